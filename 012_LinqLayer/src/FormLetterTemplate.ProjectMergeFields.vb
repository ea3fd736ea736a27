' Fills the merge-field placeholders in project letter text with values read from project,
' contact, alternate-contact, family, employee and lookup tables. The single method walks
' FieldList. For each field whose FieldID it recognises and whose Key appears in the text, it
' builds a replacement string and substitutes every occurrence of that Key. Name, address,
' salutation, email and country fields choose a source from the optional IDs: an alternate contact
' when altID is positive, otherwise a family record when depID is positive, otherwise the contact.
' Some of those parts fall back to the contact when the chosen record is blank. Multi-line values
' are joined with the RTF paragraph control word "\par ", so the text is expected to be RTF.
Partial Public Class FormLetterTemplate

    ''' <summary>
    ''' Takes the template text and the IDs that every lookup is keyed on. When altID and depID are
    ''' both positive, altID wins. A value of zero or below in either means that source is skipped.
    ''' Each field is resolved on its own with its own lookups, so one call can read the same row
    ''' many times. Cost grows with the number of distinct placeholders present in the text.
    ''' </summary>
    Public Function ReplaceMergeField(text As String, contactID As Integer, projectID As Integer, isProject As Boolean, Optional altID As Integer = 0, Optional depID As Integer = 0) As String
        ' Replace all the Merge Fields in the templates
        ' this is complex to ensure that alternate Address is used before contact address, etc.
        '***************************************************
        '*********   Only for Project Letter-Detail Template!
        '***************************************************
        Dim strReturn As String = text

        ' Fields are handled in FieldList order. If a replacement value contains another field's
        ' Key, that Key is substituted as well when its field comes later in the list. Keys whose
        ' FieldID has no Case below stay in the returned text unchanged.
        For Each mergeField As MergeField In FieldList
            Select Case mergeField.FieldID
                Case 57 ' fldProjectDesc
                    ' Each Case checks Contains first so that its lookups run only when the
                    ' placeholder is present. A Replace on an absent key would change nothing but
                    ' would still cost the lookups.
                    If strReturn.Contains(mergeField.Key) Then
                        ' Year and alias are trimmed, so values made only of spaces count as
                        ' absent and add no separator below.
                        Dim year As String = Trim(nz(DLookup("fldProjectYear", "tblProject", "fldProjectID = " & projectID), "").ToString)
                        Dim [alias] As String = Trim(nz(DLookup("fldprojectAlias", "tblProject", "fldProjectID = " & projectID), "").ToString)
                        Dim strDesc As String = Trim(nz(DLookup("fldProjectDescription", "tblProjectDescriptions", "fldProjectID = " & projectID), ""))
                        Dim projectDesc As String = strDesc
                        ' Builds "year - description - alias" and drops each separator whose
                        ' leading part is blank. Example: a blank year with description D and
                        ' alias A gives "D - A". Year Y with a blank description and blank alias
                        ' gives "Y - ".
                        If year <> "" Then
                            projectDesc = year & " - " & strDesc
                        End If
                        If [alias] <> "" Then
                            projectDesc &= " - " & [alias]
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, projectDesc)
                    End If

                Case 58 ' fldProjectAssignedTo
                    If strReturn.Contains(mergeField.Key) Then
                        ' Two-step lookup: first the project's employee ID from tblProject, then
                        ' that employee's FullName from tblEmployees. The second lookup is keyed
                        ' on whatever ID the first one returns.
                        Dim empID As Integer = nz(DLookup("fldProjectEmployeeID", "tblProject", "fldProjectID = " & projectID), 0)
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = " & empID), ""))
                    End If

                Case 59 ' fldCurrentLocation
                    If strReturn.Contains(mergeField.Key) Then
                        ' Same two-step pattern: the project's current location ID, then its
                        ' description from valTblLocation.
                        Dim locID As Integer = nz(DLookup("fldCurrentStatusLocationID", "tblProject", "fldProjectID = " & projectID), 0)
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldLocationDesc", "valTblLocation", "fldLocationID = " & locID), ""))
                    End If

                Case 60 ' fldCurrentStatus
                    If strReturn.Contains(mergeField.Key) Then
                        ' Same two-step pattern: the project's current status ID, then its text
                        ' from valtblProjectStatuses, matched on fldProjectStatusDescID.
                        Dim statusID As Integer = nz(DLookup("fldProjectCurrentStatusID", "tblProject", "fldProjectID = " & projectID), 0)
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldProjectStatusDesc", "valtblProjectStatuses", "fldProjectStatusDescID = " & statusID), ""))
                    End If

                Case 61 ' fldCurrentStatusEmpName 
                    If strReturn.Contains(mergeField.Key) Then
                        ' The status row comes from Project.GetCurrentStatusStatusID for this
                        ' project. The employee on that row is then turned into a FullName. This
                        ' is a different employee column from the project's own
                        ' fldProjectEmployeeID used in case 58.
                        Dim empID As Integer = nz(DLookup("fldStatusEmployeeID", "tblProjectStatus", "fldStatusID = " & Project.GetCurrentStatusStatusID(projectID)), 0)
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = " & empID), ""))
                    End If

                Case 62 ' fldClientName
                    If strReturn.Contains(mergeField.Key) Then
                        ' Client name is only the contact's company name. altID and depID are not
                        ' consulted here.
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), ""))
                    End If

                Case 63 ' fldAddressLine1
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        ' Empty until one of the three branches below fills it. The branch order
                        ' (altID, then depID, then contact) matches the priority in the comment
                        ' above.
                        Dim result As String = ""
                        If altID > 0 Then
                            ' Use alternate address
                            result = nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If result = "" Then
                                result = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            ' Use dependent address
                            result = nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If result = "" Then
                                result = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            ' use contact address
                            result = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, result)
                    End If

                Case 64 ' fldAddressLine2
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        Dim result As String = ""
                        If altID > 0 Then
                            result = nz(DLookup("fldAddressLine2", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If result = "" AndAlso nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "") = "" Then
                                result = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            result = nz(DLookup("fldFamilyAddressLine2", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If result = "" AndAlso nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "") = "" Then
                                result = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            result = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, result)
                    End If

                Case 65 ' fldCity
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        Dim city As String = ""
                        If altID > 0 Then
                            ' Use alternate city
                            city = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' City falls back independently of the street lines. An alternate
                            ' record with a street but no city therefore shows the contact's city.
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            ' Use dependent city
                            city = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ' Same independent city fallback for the family record, read from
                            ' fldFamilyCity.
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            ' use contact city
                            city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, city)
                    End If

                Case 66 ' fldZIP
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        Dim zip As String = ""
                        If altID > 0 Then
                            ' This flag is taken from the alternate record before any fallback. It
                            ' decides below whether the contact's zip may be used.
                            Dim cityBlank As Boolean = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "") = ""
                            ' Use alternate zip
                            zip = nz(DLookup("fldZip", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' Zip falls back to the contact only when the chosen record has
                            ' neither zip nor city. A record with city C and no zip gives an empty
                            ' zip. A record with neither takes the contact's zip, matching the
                            ' contact city that case 65 supplies in that situation.
                            If zip = "" Then
                                If cityBlank Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                        ElseIf depID > 0 Then
                            ' Same pre-fallback city flag for the family record, read from
                            ' fldFamilyCity.
                            Dim cityBlank As Boolean = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "") = ""
                            ' Use dependent zip
                            zip = nz(DLookup("fldFamilyZipCode", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ' Family zip follows the same rule: the contact's fldZipCode is used
                            ' only when the family row has neither zip nor city.
                            If zip = "" Then
                                If cityBlank Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                        Else
                            ' use contact zip
                            zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' Note that the zip column names differ by table: fldZip on alternates,
                        ' fldFamilyZipCode on family rows, fldZipCode on contacts.
                        strReturn = strReturn.Replace(mergeField.Key, zip)
                    End If

                Case 67 ' fldClientSalutation (print-as field)
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        ' Exactly one source is read first, by the same altID/depID/contact
                        ' priority. The cascade below runs only if that value is blank.
                        Dim salllutation As String = ""
                        If altID > 0 Then
                            ' Use alternate salllutation
                            salllutation = nz(DLookup("fldAltSalutation", "tblAltContacts", "fldAltContactID = " & altID), "")
                        ElseIf depID > 0 Then
                            ' Use dependent salllutation
                            salllutation = nz(DLookup("fldFamilySalutation", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                        Else
                            ' use contact salllutation
                            salllutation = nz(DLookup("fldSalutation", "tblContacts", "fldContactID = " & contactID), "")
                        End If

                        ' Cascade order: contact print-as, first name, last name, company name.
                        ' Each step runs only while the value is still blank. Trim is used only
                        ' for the blank test, so the substituted value keeps any surrounding
                        ' spaces. If all steps are blank, whatever the company-name lookup
                        ' returned is substituted.
                        If Trim(salllutation) = "" Then ' still need to replace with something
                            salllutation = nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' The first-name step is reached only when the chosen salutation and the
                        ' contact's print-as are both blank.
                        If Trim(salllutation) = "" Then ' still need to replace with something
                            salllutation = nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' The last-name step applies when the salutation, print-as and first name
                        ' are all blank.
                        If Trim(salllutation) = "" Then ' still need to replace with something
                            salllutation = nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' Last step. Its result is used whatever it is, because nothing further is
                        ' tried.
                        If Trim(salllutation) = "" Then ' still need to replace with something
                            salllutation = nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), "")
                        End If

                        ' Always run this to check for blank which would be after deleting everything from print-as field
                        strReturn = strReturn.Replace(mergeField.Key, salllutation)
                    End If

                Case 68 ' fldClientNameFirstLast
                    If strReturn.Contains(mergeField.Key) Then
                        ' First and last names are joined with a space and then trimmed, so a
                        ' blank first name with last name N gives "N", and two blanks give "".
                        ' Only outer spaces are removed. Alternate and family names are not used
                        ' here.
                        strReturn = strReturn.Replace(mergeField.Key, Trim(nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), "") & " " & nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), "")))
                    End If

                Case 69 ' fldState/Province
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        Dim result As String = ""
                        If altID > 0 Then
                            ' The table argument is a join expression, so the state text comes
                            ' from valTblStates through the record's state ID. A record whose ID
                            ' has no match yields no State/Province and goes on to the fallback.
                            ' The join column differs by table: fldStateID on alternates,
                            ' fldFamilyState on family rows, fldState on contacts.
                            result = nz(DLookup("[State/Province]", "tblAltContacts A LEFT JOIN valTblStates S ON S.StateID = A.fldStateID", "fldAltContactID = " & altID), "")
                            ' The state falls back to the contact whenever the alternate record's
                            ' state is blank, independently of its street or city.
                            If result = "" Then
                                result = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            result = nz(DLookup("[State/Province]", "tblFamilyInfo F LEFT JOIN valTblStates S ON S.StateID = F.fldFamilyState", "fldFamilyInfoID = " & depID), "")
                            ' Same independent state fallback for a family record.
                            If result = "" Then
                                result = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                        Else
                            result = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, result)
                    End If

                Case 70 ' fldAsignedTo
                    ' There is no Contains guard, so both lookups run on every call. When the key
                    ' is absent, the Replace changes nothing. The employee comes from the
                    ' contact's fldAssignedEmpID, not from the project as in case 58.
                    Dim empID As Integer = nz(DLookup("fldAssignedEmpID", "tblContacts", "fldContactID = " & contactID), 0)
                    strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = " & empID), ""))

                Case 71 ' fldEmail
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        Dim result As String = ""
                        ' Email has no fallback. A blank alternate or family email is passed to
                        ' ParseEmail as is, not replaced by the contact's address. The family
                        ' column is fldEmail, while the alternate and contact tables use
                        ' fldEmailAddress.
                        If altID > 0 Then
                            ' Use alternate email
                            result = ParseEmail(nz(DLookup("fldEmailAddress", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            ' Use dependent email
                            result = ParseEmail(nz(DLookup("fldEmail", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            ' use contact email
                            result = ParseEmail(nz(DLookup("fldEmailAddress", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        strReturn = strReturn.Replace(mergeField.Key, result)
                    End If

                Case 72 ' fldFEIN
                    If strReturn.Contains(mergeField.Key) Then
                        Dim result As String = String.Empty
                        ' The FEIN comes from the contact's SensitiveData, loaded through
                        ' ContactManager for contactID and the current company. Only the first
                        ' item is read.
                        Dim c As New ContactManager(contactID, ContactManager.ID_Type.ContactID, OTMy.MyNamespace.CompanyID)
                        If c IsNot Nothing Then
                            If c.Count > 0 Then
                                ' The stored value is decrypted only when a FEIN element exists.
                                ' Otherwise result stays empty, and it still passes through the
                                ' formatter chosen below.
                                If c.Item(0).SensitiveData.Element("FEIN") IsNot Nothing Then
                                    result = c.Item(0).SensitiveData.Element("FEIN").Value.Decrypt
                                End If
                                ' Country is read from the same source priority as the address
                                ' fields, with no fallback to the contact. Only the value "Canada"
                                ' selects FormatCanadaFEIN. Any other value, including blank,
                                ' selects FormatFEIN.
                                Dim country As String = ""
                                If altID > 0 Then
                                    country = nz(DLookup("fldCountry", "tblAltContacts", "fldAltContactID = " & altID), "")
                                ElseIf depID > 0 Then
                                    country = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                                Else
                                    country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                                If country = "Canada" Then
                                    result = FormatCanadaFEIN(result, 0)
                                Else
                                    result = FormatFEIN(result)
                                End If
                            End If
                        End If
                        ' When ContactManager returns no items, result is still the empty string,
                        ' so the placeholder is removed.
                        strReturn = strReturn.Replace(mergeField.Key, result)
                    End If

                Case 73 ' fldFeePerClient
                    If strReturn.Contains(mergeField.Key) Then
                        ' The fee is held as a Double and formatted with the "c2" currency format
                        ' of the current culture. For example, 150 becomes "$150.00" under an
                        ' en-US culture.
                        Dim feePerClient As Double = nz(DLookup("fldTaxPrepFee", "tblContacts", "fldContactID = " & contactID), 0.0)
                        strReturn = strReturn.Replace(mergeField.Key, feePerClient.ToString("c2"))
                    End If

                Case 74 ' fldTaxYear
                    If strReturn.Contains(mergeField.Key) Then
                        ' Inserts the raw project year. Unlike the year in case 57, it is not
                        ' trimmed.
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldProjectYear", "tblProject", "fldProjectID = " & projectID), ""))
                    End If

                Case 75 ' fldProjectDueDateLong
                    If strReturn.Contains(mergeField.Key) Then
                        ' A due date whose date part equals NullDate counts as absent and becomes
                        ' an empty string. Any other date is shown in the current culture's short
                        ' date pattern.
                        Dim dueDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If dueDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, dueDate.ToShortDateString)
                        End If
                    End If

                Case 76 ' fldProject1stExtensionDate
                    If strReturn.Contains(mergeField.Key) Then
                        ' Same absent-date rule for the first extension due date.
                        Dim date1 As Date = nz(DLookup("fldProject1stExtensionDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If date1.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, date1.ToShortDateString)
                        End If
                    End If

                Case 77 ' fldProject2ndExtensionDate
                    If strReturn.Contains(mergeField.Key) Then
                        ' Same absent-date rule for the second extension due date.
                        Dim date2 As Date = nz(DLookup("fldProject2ndExtensionDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If date2.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, date2.ToShortDateString)
                        End If
                    End If

                Case 82 ' fldTitleSalutation (print-as field)
                    ' Only uses contact
                    If strReturn.Contains(mergeField.Key) Then
                        ' Only the contact's print-as value is used, with no alternate or family
                        ' source and no cascade as in case 67. A blank value removes the
                        ' placeholder.
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), ""))
                    End If

                Case 83 ' fldDueMonth
                    If strReturn.Contains(mergeField.Key) Then
                        ' Cases 83 through 88 all start from the project due date and share the
                        ' same NullDate test for an absent date.
                        Dim dueDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If dueDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            ' The full month name one month before the due date. For example, a
                            ' due date in March gives "February". AddMonths keeps the day valid by
                            ' clamping it to the end of a shorter month.
                            strReturn = strReturn.Replace(mergeField.Key, dueDate.AddMonths(-1).ToString("MMMM"))
                        End If
                    End If

                Case 84 ' fldCurrentMonth
                    If strReturn.Contains(mergeField.Key) Then
                        ' Reads the project due date, so the month shown is the due date's own
                        ' month.
                        Dim currentDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If currentDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, currentDate.ToString("MMMM"))
                        End If
                    End If

                Case 85 ' fldNextMonth
                    If strReturn.Contains(mergeField.Key) Then
                        Dim nextDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If nextDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            ' One month after the due date. A December due date rolls over to
                            ' "January".
                            strReturn = strReturn.Replace(mergeField.Key, nextDate.AddMonths(1).ToString("MMMM"))
                        End If
                    End If

                Case 86 ' fldDuePrevMonthYear
                    If strReturn.Contains(mergeField.Key) Then
                        Dim dueDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If dueDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            ' AddMonths also moves the year. A January due date gives "December, "
                            ' followed by the previous year.
                            strReturn = strReturn.Replace(mergeField.Key, dueDate.AddMonths(-1).ToString("MMMM, yyyy"))
                        End If
                    End If

                Case 87 ' fldDueCurrentMonthYear
                    If strReturn.Contains(mergeField.Key) Then
                        Dim currentDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If currentDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            ' The due date's own month and year, for example "March, " followed by
                            ' its year.
                            strReturn = strReturn.Replace(mergeField.Key, currentDate.ToString("MMMM, yyyy"))
                        End If
                    End If

                Case 88 ' fldDueNextMonthYear
                    If strReturn.Contains(mergeField.Key) Then
                        Dim nextDate As Date = nz(DLookup("fldProjectDueDate", "tblProject", "fldProjectID = " & projectID), NullDate)
                        If nextDate.Date = NullDate Then
                            strReturn = strReturn.Replace(mergeField.Key, "")
                        Else
                            ' A December due date gives "January, " followed by the next year.
                            strReturn = strReturn.Replace(mergeField.Key, nextDate.AddMonths(1).ToString("MMMM, yyyy"))
                        End If
                    End If

                Case 96 ' fldClientPrintAs
                    ' only uses contact table
                    If strReturn.Contains(mergeField.Key) Then
                        ' Gives the same value as case 82: the contact's print-as, taken as
                        ' stored.
                        strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), ""))
                    End If

                Case 112 ' fldClientAddress
                    ' Is a combination - line1: -1-<CR> (uses contact or dependent), -2-<CR> (uses contact), -3-, -4-
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        ' rtnA collects the finished address block. The other six hold the parts
                        ' after any fallback has been applied.
                        Dim rtnA As String = ""
                        Dim strA1 As String = ""
                        Dim strA2 As String = ""
                        Dim strA3 As String = ""
                        Dim strCity As String = ""
                        Dim strState As String = ""
                        Dim strZip As String = ""

                        If altID > 0 Then
                            ' All six parts are read from the alternate record first. Blank parts
                            ' are then filled from the contact under the rules below.
                            strA1 = nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "")
                            strA2 = nz(DLookup("fldAddressLine2", "tblAltContacts", "fldAltContactID = " & altID), "")
                            strA3 = nz(DLookup("fldAddressLine3", "tblAltContacts", "fldAltContactID = " & altID), "")
                            strCity = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' State uses the alternate record's fldStateID joined to valTblStates,
                            ' aliased here as C.
                            strState = nz(DLookup("[State/Province]", "tblAltContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldStateID", "fldAltContactID = " & altID), "")
                            strZip = nz(DLookup("fldZip", "tblAltContacts", "fldAltContactID = " & altID), "")
                            Dim cityBlank As Boolean = strCity = ""
                            Dim a1Blank As Boolean = strA1 = ""
                            If strA1 = "" Then ' Use contact address if no alt address
                                strA1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strA2 = "" AndAlso a1Blank Then ' Use contact address if no alt address
                                strA2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strA3 = "" AndAlso a1Blank Then ' Use contact address if no alt address
                                strA3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            ' City and state fall back independently of each other and of the
                            ' street lines.
                            If strCity = "" Then
                                strCity = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strState = "" Then
                                strState = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                            ' Zip falls back only when the alternate record had no city, matching
                            ' case 66.
                            If strZip = "" Then
                                If cityBlank Then
                                    strZip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                            ' Add the address parts
                            If strA1 <> "" Then
                                rtnA &= strA1
                            End If
                            If strA2 <> "" Then
                                If strA1 <> "" Then
                                    rtnA &= "\par " & strA2
                                Else
                                    rtnA &= strA2
                                End If
                            End If
                            If strA3 <> "" Then
                                If strA1 <> "" Or strA2 <> "" Then
                                    rtnA &= "\par " & strA3
                                Else
                                    rtnA &= strA3
                                End If
                            End If
                            ' The city starts a new paragraph only if a street line was written.
                            ' State and zip stay on the same line as the city, as in "C, S Z".
                            If strCity <> "" Then
                                If strA1 <> "" Or strA2 <> "" Or strA3 <> "" Then
                                    rtnA &= "\par " & strCity
                                Else
                                    rtnA &= strCity
                                End If
                                ' The zip is appended only after a state. A city C with zip Z and
                                ' no state gives just "C".
                                If strState <> "" Then
                                    rtnA &= ", " & strState
                                    If strZip <> "" Then
                                        rtnA &= " " & strZip
                                    End If
                                End If
                            ElseIf strState <> "" Then
                                ' With no city, the state is always preceded by "\par ", even when
                                ' no street line was written. In that case the block begins with a
                                ' paragraph break, as in "\par S Z".
                                rtnA &= "\par " & strState
                                If strZip <> "" Then
                                    rtnA &= " " & strZip
                                End If
                            ElseIf strZip <> "" Then
                                ' With no city and no state, the zip alone is written after a
                                ' paragraph break.
                                rtnA &= "\par " & strZip
                            End If
                        ElseIf depID > 0 Then
                            strA1 = nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            strA2 = nz(DLookup("fldFamilyAddressLine2", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            strA3 = nz(DLookup("fldAddressLine3", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            strCity = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            strState = nz(DLookup("[State/Province]", "tblFamilyInfo F LEFT JOIN valTblStates S ON S.StateID = F.fldFamilyState", "fldFamilyInfoID = " & depID), "")
                            strZip = nz(DLookup("fldFamilyZipCode", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ' Flags taken before fallback, with the same meaning as in the
                            ' alternate branch.
                            Dim cityBlank As Boolean = strCity = ""
                            Dim a1Blank As Boolean = strA1 = ""
                            If strA1 = "" Then ' Use contact address if no alt address
                                strA1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strA2 = "" AndAlso a1Blank Then ' Use contact address if no alt address
                                strA2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strA3 = "" AndAlso a1Blank Then ' Use contact address if no alt address
                                strA3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            ' City and state fall back independently. Zip falls back only when the
                            ' family city was blank.
                            If strCity = "" Then
                                strCity = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If strState = "" Then
                                strState = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                            If strZip = "" Then
                                If cityBlank Then
                                    strZip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                            ' Add the address parts
                            If strA1 <> "" Then
                                ' Same assembly as the alternate branch: separators only after
                                ' earlier parts, and "City, State Zip" on one line.
                                rtnA &= strA1
                            End If
                            If strA2 <> "" Then
                                If strA1 <> "" Then
                                    rtnA &= "\par " & strA2
                                Else
                                    rtnA &= strA2
                                End If
                            End If
                            If strA3 <> "" Then
                                If strA1 <> "" Or strA2 <> "" Then
                                    rtnA &= "\par " & strA3
                                Else
                                    rtnA &= strA3
                                End If
                            End If
                            ' City line handling is identical to the alternate branch, including
                            ' the zip being dropped when there is no state.
                            If strCity <> "" Then
                                If strA1 <> "" Or strA2 <> "" Or strA3 <> "" Then
                                    rtnA &= "\par " & strCity
                                Else
                                    rtnA &= strCity
                                End If
                                If strState <> "" Then
                                    rtnA &= ", " & strState
                                    If strZip <> "" Then
                                        rtnA &= " " & strZip
                                    End If
                                End If
                            ElseIf strState <> "" Then
                                ' Same leading "\par " behaviour when there is no city.
                                rtnA &= "\par " & strState
                                If strZip <> "" Then
                                    rtnA &= " " & strZip
                                End If
                            ElseIf strZip <> "" Then
                                rtnA &= "\par " & strZip
                            End If
                        Else
                            ' Contact branch: all six parts come from tblContacts with no
                            ' fallbacks.
                            strA1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            strA2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            strA3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            strCity = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            strState = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            strZip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                            ' Add the address parts
                            If strA1 <> "" Then
                                ' Assembly is identical to the two branches above.
                                rtnA &= strA1
                            End If
                            If strA2 <> "" Then
                                If strA1 <> "" Then
                                    rtnA &= "\par " & strA2
                                Else
                                    rtnA &= strA2
                                End If
                            End If
                            If strA3 <> "" Then
                                If strA1 <> "" Or strA2 <> "" Then
                                    rtnA &= "\par " & strA3
                                Else
                                    rtnA &= strA3
                                End If
                            End If
                            ' City, state and zip are placed exactly as in the other branches.
                            If strCity <> "" Then
                                If strA1 <> "" Or strA2 <> "" Or strA3 <> "" Then
                                    rtnA &= "\par " & strCity
                                Else
                                    rtnA &= strCity
                                End If
                                If strState <> "" Then
                                    rtnA &= ", " & strState
                                    If strZip <> "" Then
                                        rtnA &= " " & strZip
                                    End If
                                End If
                            ElseIf strState <> "" Then
                                ' A state with no city again starts with "\par ", even when
                                ' nothing precedes it.
                                rtnA &= "\par " & strState
                                If strZip <> "" Then
                                    rtnA &= " " & strZip
                                End If
                            ElseIf strZip <> "" Then
                                rtnA &= "\par " & strZip
                            End If
                        End If
                        ' The whole block is substituted in one Replace. It may contain several
                        ' "\par " breaks, or be empty when every part is blank.
                        strReturn = strReturn.Replace(mergeField.Key, rtnA)
                    End If

                Case 115 ' fldClientFirstName
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        If altID > 0 Then
                            ' First name has no fallback. A blank alternate or family first name
                            ' gives an empty string, not the contact's.
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldFirstName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldFirstName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If

                Case 116 ' fldClientLastName
                    ' Uses, in order of priority: tblAltContacts, tblFamilyInfo, tblContacts
                    If strReturn.Contains(mergeField.Key) Then
                        If altID > 0 Then
                            ' Last name follows the same rule: it is taken only from the chosen
                            ' source.
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldLastName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldLastName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            strReturn = strReturn.Replace(mergeField.Key, nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If

                Case 118 ' fldMissingInfoTxt
                    ' BEFORE CALLING THIS: 
                    ' Generate the missing info list in the right order
                    If strReturn.Contains(mergeField.Key) Then
                        ' Missing-info items for the project, loaded with a second argument of
                        ' False. They are listed in the order the manager enumerates them.
                        Dim missingInfo As New MissingInfoManager(projectID, False)
                        Dim strMIL As String = ""
                        If missingInfo IsNot Nothing Then
                            If missingInfo.Count > 0 Then
                                ' Line numbers start at 1 and increase by one per item, including
                                ' items whose text parts are all blank.
                                Dim lineCount As Integer = 1
                                For Each miItem In missingInfo
                                    ' The item's description text comes from
                                    ' Utility.GetMissingInfoItemDesc, keyed on its ItemID.
                                    Dim miDesc As String = Utility.GetMissingInfoItemDesc(miItem.ItemID)
                                    ' Items after the first are separated by an RTF paragraph
                                    ' break, giving one numbered line each.
                                    If strMIL <> "" Then
                                        strMIL &= "\par "
                                    End If
                                    strMIL &= lineCount & ". " & miDesc
                                    ' A string compared as greater than "" is non-empty. VB treats
                                    ' a Nothing string as "" in comparisons, so Nothing also
                                    ' counts as absent.
                                    If miItem.Issuer > "" Then
                                        If miDesc = "" Then
                                            strMIL &= miItem.Issuer
                                        Else
                                            strMIL &= " - " & miItem.Issuer
                                        End If
                                    End If
                                    If miItem.Description > "" Then
                                        If miDesc = "" And miItem.Issuer = "" Then
                                            strMIL &= miItem.Description
                                        Else
                                            strMIL &= " - " & miItem.Description
                                        End If
                                    End If
                                    lineCount += 1
                                Next
                            End If
                        End If
                        ' With no items, strMIL stays empty and the placeholder is removed.
                        strReturn = strReturn.Replace(mergeField.Key, strMIL)
                    End If

            End Select
        Next
        ' Returns the text with every recognised, present placeholder replaced. Unrecognised keys
        ' are left in place.
        Return strReturn
    End Function

End Class
