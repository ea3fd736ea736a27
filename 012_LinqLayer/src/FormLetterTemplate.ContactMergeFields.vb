' Fills in a letter's contact and billing merge fields. The one method walks FieldList, and for
' each entry whose FieldID matches a contact or firm id in enumMergeField and whose Key appears in
' the text, it looks up a value and replaces every occurrence of that key. Values come from
' single-value DLookup calls against tblContacts, tblAltContacts, tblFamilyInfo and value tables,
' from SQL run through ScalarConnection.DTable, from ContactManager's decrypted SensitiveData XML,
' and from InvoiceManager and PaymentInvoiceManager lists. For person and address fields, a
' positive altID picks the alternate contact first, otherwise a positive depID picks the family
' member, otherwise the contact itself, with field-specific fallbacks to the contact's own row.
' The mailing-address block joins its lines with the RTF paragraph control word \par.
Imports LinqLayer.Utility
Imports Newtonsoft.Json
Imports OTAudit
Imports System.Web.UI
Imports System.Xml.Linq
Imports System.Data.SqlClient
Imports PortalService.ServiceModel

Partial Public Class FormLetterTemplate

    ''' <summary>
    ''' Returns text with the contact merge keys filled in for contactID, and FieldList must already
    ''' hold the merge fields (FieldID and Key) when it is called. billingInterval is the minimum
    ''' invoice age in days used by the overdue-invoice fields. altID and depID, when positive,
    ''' switch person fields to an alternate contact or a family member. invoiceIds2 names invoices
    ''' loaded through InvoiceManager and invoiceIds names invoices read by SQL; when both are
    ''' Nothing or empty, an overdue query picks the invoices. A key whose FieldID has no Case below
    ''' stays in the text unchanged.
    ''' </summary>
    Public Function ReplaceMergeFieldContact(ByVal text As String, ByVal contactID As Integer, ByVal billingInterval As Integer, Optional ByVal altID As Integer = 0, Optional ByVal depID As Integer = 0, Optional ByVal invoiceIds As List(Of Integer) = Nothing, Optional ByVal invoiceIds2 As List(Of Integer) = Nothing) As String
        ' This is a working copy, and each Case replaces into it, so later fields see earlier
        ' replacements. A looked-up value that itself contains another field's key would be
        ' replaced again when that field comes up later in FieldList.
        Dim returnText As String = text

        ' The order of FieldList sets the replacement order. A key listed a second time finds
        ' nothing on its second pass, because Contains fails once the first Replace has removed
        ' it, unless a merged value brought the key back.
        For Each fld In FieldList
            ' Each Case tests Contains first, so its database lookups run only when the letter
            ' actually uses that key. String.Replace then swaps every occurrence of the key, not
            ' just the first.
            Select Case fld.FieldID
                Case enumMergeField.ContactExtraPhone2
                    If returnText.Contains(fld.Key) Then
                        ' The contact-only phone fields read tblContacts by contactID even when
                        ' altID or depID is set, and a null column merges as an empty string.
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldExtraPhone2", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactExtraPhone2Desc
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldExtraPhone2Desc", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactPagerPhone
                    If returnText.Contains(fld.Key) Then
                        ' The pager number is stored in fldPager. Like the other plain phone
                        ' columns, it is merged exactly as stored, with no formatting.
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldPager", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactPhoneCS
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustServPhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactPhoneTech
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldTechSupportPhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactSSN
                    ' The SSN is held encrypted inside the SensitiveData XML, so it is read
                    ' through ContactManager rather than DLookup. The record is loaded by contact
                    ' id with the company id from OTMy.MyNamespace.CompanyID.
                    If returnText.Contains(fld.Key) Then

                        Dim ssn As String = String.Empty
                        Dim contactMngr As ContactManager = New ContactManager(contactID, ContactManager.ID_Type.ContactID, OTMy.MyNamespace.CompanyID)
                        Dim contactDep As ContactDependant
                        ' If the manager loads no contact, ssn stays empty and the key is still
                        ' blanked at the Replace below, so the raw key never reaches the letter.
                        If Not contactMngr Is Nothing AndAlso contactMngr.Count > 0 Then
                            Dim country As String = ""
                            ' Only depID matters for this field, and altID is never consulted.
                            ' With a positive depID, the number comes from the dependant whose
                            ' FamilyInfoID matches, under the element SSN. Otherwise it comes from
                            ' the contact's SocialSecurityNum element.
                            If depID > 0 Then
                                contactDep = contactMngr(0).Dependants.Where(Function(d) d.FamilyInfoID = depID).FirstOrDefault
                                ' A missing element leaves ssn empty, and a present one is
                                ' decrypted by the Decrypt extension. The dependant's own country,
                                ' not the contact's, decides the dash layout below.
                                If Not contactDep.SensitiveData.Element(XName.Get("SSN")) Is Nothing Then ssn = contactDep.SensitiveData.Element(XName.Get("SSN")).Value.Decrypt
                                country = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            Else
                                If Not contactMngr(0).SensitiveData.Element(XName.Get("SocialSecurityNum")) Is Nothing Then ssn = contactMngr(0).SensitiveData.Element(XName.Get("SocialSecurityNum")).Value.Decrypt
                                country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                            End If

                            ' Dashes are added only to a 9-character value; any other length,
                            ' including empty, is merged as stored. For example, 123456789 with
                            ' country Canada gets dashes at index 3 and then 7, giving
                            ' 123-456-789. Any other country gets dashes at 3 and then 6, giving
                            ' 123-45-6789. The second index counts the dash already inserted.
                            If ssn.Length = 9 Then
                                If country = "Canada" Then
                                    ssn = ssn.Insert(3, "-")
                                    ssn = ssn.Insert(7, "-")
                                Else
                                    ssn = ssn.Insert(3, "-")
                                    ssn = ssn.Insert(6, "-")
                                End If
                            End If
                        End If

                        ' This Replace runs whether or not a contact was found, so the key is
                        ' always removed from the text.
                        returnText = returnText.Replace(fld.Key, ssn)
                    End If
                Case enumMergeField.ContactTaxID
                    If returnText.Contains(fld.Key) Then
                        ' The FEIN is always read from the contact's SensitiveData, whichever of
                        ' altID or depID is set. Those ids only choose whose country decides the
                        ' formatting.
                        Dim fein As String = String.Empty
                        Dim contactMngr As ContactManager = New ContactManager(contactID, ContactManager.ID_Type.ContactID, OTMy.MyNamespace.CompanyID)
                        ' With no contact loaded, fein stays empty and neither formatter runs, so
                        ' the key is replaced by an empty string.
                        If Not contactMngr Is Nothing AndAlso contactMngr.Count > 0 Then
                            If Not contactMngr(0).SensitiveData.Element(XName.Get("FEIN")) Is Nothing Then fein = contactMngr(0).SensitiveData.Element(XName.Get("FEIN")).Value.Decrypt
                            Dim country As String = ""
                            If altID > 0 Then
                                country = nz(DLookup("fldCountry", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ElseIf depID > 0 Then
                                country = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            Else
                                country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            ' When the country is exactly Canada, the value goes to
                            ' FormatCanadaFEIN with 0 as its second argument. Any other country,
                            ' including an empty one, goes to FormatFEIN.
                            If country = "Canada" Then
                                fein = FormatCanadaFEIN(fein, 0)
                            Else
                                fein = FormatFEIN(fein)
                            End If
                        End If

                        returnText = returnText.Replace(fld.Key, fein)
                    End If
                Case enumMergeField.ContactCID
                    If returnText.Contains(fld.Key) Then
                        ' The customer number and the account number below are separate
                        ' tblContacts columns, fldCustomerNumber and fldAccountNumber, and each is
                        ' merged as stored.
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustomerNumber", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactAccountNumber
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldAccountNumber", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactAddress1
                    If returnText.Contains(fld.Key) Then
                        Dim addr1 As String = ""
                        If altID > 0 Then
                            addr1 = nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If addr1 = "" Then
                                addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            addr1 = nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If addr1 = "" Then
                                addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        ' Only the first line of a multi-line value is kept. The text is cut at
                        ' the first line feed, or, if there is none, at the first carriage return;
                        ' for example, Suite A followed by a line feed and Floor 2 merges as Suite
                        ' A.
                        If addr1.Contains(vbLf) Then
                            addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Lf))
                        ElseIf addr1.Contains(vbCr) Then
                            addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Cr))
                        End If
                        returnText = returnText.Replace(fld.Key, addr1)
                    End If
                Case enumMergeField.ContactAddress2
                    If returnText.Contains(fld.Key) Then
                        Dim addr2 As String = ""
                        If altID > 0 Then
                            addr2 = nz(DLookup("fldAddressLine2", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If addr2 = "" AndAlso nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "") = "" Then
                                addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            addr2 = nz(DLookup("fldFamilyAddressLine2", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If addr2 = "" AndAlso nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "") = "" Then
                                addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        returnText = returnText.Replace(fld.Key, addr2)
                    End If
                ' City falls back to the contact's city whenever the chosen alternate or family
                ' record has none. The family city column is fldFamilyCity.
                Case enumMergeField.ContactCity
                    If returnText.Contains(fld.Key) Then
                        Dim city As String = ""
                        If altID > 0 Then
                            city = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            city = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        returnText = returnText.Replace(fld.Key, city)
                    End If
                ' State text is the [State/Province] column of valTblStates, reached by a LEFT
                ' JOIN on the stored state id, so an id with no match reads as empty. The
                ' contact's country is read up front for the fallback test.
                Case enumMergeField.ContactState
                    If returnText.Contains(fld.Key) Then
                        Dim state As String = ""
                        Dim alt_Country As String = ""
                        Dim contact_Country As String = ""
                        contact_Country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                        If altID > 0 Then
                            state = nz(DLookup("[State/Province]", "tblAltContacts A LEFT JOIN valTblStates S ON S.StateID = A.fldStateID", "fldAltContactID = " & altID), "")
                            alt_Country = nz(DLookup("fldCountry", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' An empty alternate state is replaced by the contact's state only
                            ' when the alternate's country is empty or equal to the contact's. A
                            ' record in another country therefore keeps a blank state instead of
                            ' borrowing one.
                            If state = "" AndAlso (alt_Country = contact_Country Or alt_Country = "") Then
                                state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            state = nz(DLookup("[State/Province]", "tblFamilyInfo F LEFT JOIN valTblStates S ON S.StateID = F.fldFamilyState", "fldFamilyInfoID = " & depID), "")
                            alt_Country = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If state = "" AndAlso (alt_Country = contact_Country Or alt_Country = "") Then
                                state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                        Else
                            state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                        End If
                        returnText = returnText.Replace(fld.Key, state)
                    End If
                ' Zip falls back to the contact's zip only when the alternate or family record has
                ' neither a zip nor a city. This keeps a record with its own city from getting the
                ' contact's postal code. The contact's column is fldZipCode, the alternate's is
                ' fldZip and the family's is fldFamilyZipCode.
                Case enumMergeField.ContactZip
                    If returnText.Contains(fld.Key) Then
                        Dim zip As String = ""
                        If altID > 0 Then
                            ' emptyCity is taken from the record's own city, which is the
                            ' condition the zip fallback depends on.
                            Dim emptyCity As Boolean = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "") = ""
                            zip = nz(DLookup("fldZip", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If zip = "" Then
                                If emptyCity Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                        ElseIf depID > 0 Then
                            Dim emptyCity As Boolean = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "") = ""
                            zip = nz(DLookup("fldFamilyZipCode", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If zip = "" Then
                                If emptyCity Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                        Else
                            zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                        End If
                        returnText = returnText.Replace(fld.Key, zip)
                    End If
                ' The chosen record's raw e-mail value is passed through ParseEmail. Unlike the
                ' address fields, there is no fallback to the contact when the alternate or family
                ' e-mail is empty.
                Case enumMergeField.ContactEmail
                    If returnText.Contains(fld.Key) Then
                        Dim email As String = ""
                        If altID > 0 Then
                            email = ParseEmail(nz(DLookup("fldEmailAddress", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            email = ParseEmail(nz(DLookup("fldEmail", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            email = ParseEmail(nz(DLookup("fldEmailAddress", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        returnText = returnText.Replace(fld.Key, email)
                    End If
                Case enumMergeField.ContactWebAddress
                    If returnText.Contains(fld.Key) Then
                        ' The value is split on #, and only the second piece is merged, in lower
                        ' case; for example, Label#TARGET# merges as target. A value with no # has
                        ' a single piece and merges as empty.
                        Dim webaddress As String = nz(DLookup("fldWebAddress", "tblContacts", "fldContactID = " & contactID), "")
                        If webaddress.Split("#").Count > 1 Then
                            returnText = returnText.Replace(fld.Key, webaddress.Split("#")(1).ToLower)
                        Else
                            returnText = returnText.Replace(fld.Key, "")
                        End If
                    End If
                ' This is a two-step lookup. It reads the contact's assigned employee id (0 when
                ' null), then that employee's FullName, and a null name merges as empty.
                Case enumMergeField.ContactEmployee
                    If returnText.Contains(fld.Key) Then
                        Dim emp As Integer = nz(DLookup("fldAssignedEmpID", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("FullName", "tblEmployees", "fldEmployeeID = " & emp), ""))
                    End If
                Case enumMergeField.ContactYearEnd
                    If returnText.Contains(fld.Key) Then
                        ' A null fiscal year end comes back as NullDate and merges as empty.
                        ' Otherwise the M/d format shows only the month and day, with no year; 31
                        ' December merges as 12/31 where the date separator is a slash.
                        Dim yearend As Date = nz(DLookup("fldFYEnding", "tblContacts", "fldContactID = " & contactID), NullDate)
                        If yearend.Date = NullDate Then
                            returnText = returnText.Replace(fld.Key, "")
                        Else
                            returnText = returnText.Replace(fld.Key, yearend.ToString("M/d"))
                        End If
                    End If
                ' The type, profession, industry and relationship fields share one pattern. The
                ' contact row holds an id, a null id becomes 0, and the merged text is the
                ' description for that id in the matching value table, or empty when that lookup
                ' is null.
                Case enumMergeField.ContactType
                    If returnText.Contains(fld.Key) Then
                        Dim entityID As Integer = nz(DLookup("fldEntityTypeID", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldEntityTypeDesc", "valTblEntityTypes", "fldEntityTypeID = " & entityID), ""))
                    End If
                Case enumMergeField.ContactProfession
                    If returnText.Contains(fld.Key) Then
                        Dim prof As Integer = nz(DLookup("fldProfessionID", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldProfession", "valTblProfessions", "fldProfessionID = " & prof), ""))
                    End If
                Case enumMergeField.ContactIndustry
                    If returnText.Contains(fld.Key) Then
                        Dim indu As Integer = nz(DLookup("fldIndustryID", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldIndustry", "valTblIndustry", "fldIndustryID = " & indu), ""))
                    End If
                ' Relationship reads fldContactTypeID and takes its text from valTblContactTypes.
                Case enumMergeField.ContactRelationship
                    If returnText.Contains(fld.Key) Then
                        Dim cttype As Integer = nz(DLookup("fldContactTypeID", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldContactType", "valTblContactTypes", "fldContactTypeID = " & cttype), ""))
                    End If
                Case enumMergeField.ContactCompanyName
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' First and last names follow the alternate, then family, then contact precedence
                ' with no fallback, so an alternate with a blank first name merges blank.
                Case enumMergeField.ContactFirst
                    If returnText.Contains(fld.Key) Then
                        If altID > 0 Then
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldFirstName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldFirstName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If
                Case enumMergeField.ContactLast
                    If returnText.Contains(fld.Key) Then
                        If altID > 0 Then
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldLastName", "tblAltContacts", "fldAltContactID = " & altID), ""))
                        ElseIf depID > 0 Then
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldLastName", "tblFamilyInfo", "fldFamilyInfoID = " & depID), ""))
                        Else
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If
                ' Title and the phone fields that follow always come from the contact's row, even
                ' when altID or depID is set.
                Case enumMergeField.ContactTitle
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldTitle", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactWorkPhone
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldWorkPhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactFaxPhone
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldFaxPhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' The extension is stored in fldWorkExtension and is merged separately from the
                ' work phone number.
                Case enumMergeField.ContactExtension
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldWorkExtension", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactHomePhone
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldHomePhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactMobilePhone
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldMobilePhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactExtraPhone1
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldExtraPhone1", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactExtraPhone1Desc
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldExtraPhone1Desc", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' DLookup is given TOP 1 on the amount, plus criteria that filter to this contact,
                ' status ids 3, 4 or 5 and non-negative amounts, followed by ORDER BY
                ' fldInvoiceDate DESC. The value is therefore the newest qualifying invoice's
                ' amount, not a sum. It defaults to 0, is rounded to two places, turned into a
                ' string and then passed to Format with the Currency named format.
                Case enumMergeField.ContactCurrentBal
                    If returnText.Contains(fld.Key) Then
                        Dim CurrentBalance As String = Math.Round(nz(DLookup("TOP 1 fldInvoiceAmount", "tblInvoice", "fldInvoiceContactID = " & contactID & " AND fldInvoiceStatusID IN ( 3,4,5 ) AND fldInvoiceAmount >= 0 ORDER BY fldInvoiceDate DESC"), 0), 2).ToString()
                        returnText = returnText.Replace(fld.Key, Format(CurrentBalance, "Currency"))
                    End If
                ' Date of incorporation is contact-only. NullDate merges as empty; any other date
                ' uses the current culture's short date pattern.
                Case enumMergeField.ContactDOI
                    If returnText.Contains(fld.Key) Then
                        Dim doi As Date = nz(DLookup("fldDOI", "tblContacts", "fldContactID = " & contactID), NullDate)
                        If doi.Date = NullDate Then
                            returnText = returnText.Replace(fld.Key, "")
                        Else
                            returnText = returnText.Replace(fld.Key, doi.ToShortDateString())
                        End If
                    End If
                ' Date of birth reads a different column for each record kind: fldAltContactDOB,
                ' fldBirthDate or fldDOB. There is no fallback, so an alternate without a birth
                ' date merges empty.
                Case enumMergeField.ContactDOB
                    If returnText.Contains(fld.Key) Then
                        Dim dob As Date = NullDate
                        If altID > 0 Then
                            dob = nz(DLookup("fldAltContactDOB", "tblAltContacts", "fldAltContactID = " & altID), NullDate)
                        ElseIf depID > 0 Then
                            dob = nz(DLookup("fldBirthDate", "tblFamilyInfo", "fldFamilyInfoID = " & depID), NullDate)
                        Else
                            dob = nz(DLookup("fldDOB", "tblContacts", "fldContactID = " & contactID), NullDate)
                        End If
                        If dob.Date = NullDate Then
                            returnText = returnText.Replace(fld.Key, "")
                        Else
                            returnText = returnText.Replace(fld.Key, dob.ToShortDateString())
                        End If

                    End If
                ' fldReferredBy holds another contact's id (0 when null). The merged text is that
                ' referring contact's company name, or empty when that lookup is null.
                Case enumMergeField.ContactReferredBy
                    If returnText.Contains(fld.Key) Then
                        Dim ref As Integer = nz(DLookup("fldReferredBy", "tblContacts", "fldContactID = " & contactID), 0)
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & ref), ""))
                    End If
                Case enumMergeField.ContactSince
                    If returnText.Contains(fld.Key) Then
                        ' Client-since uses the same NullDate test as the other dates, so a
                        ' missing value blanks the key instead of printing the sentinel date.
                        Dim clientsince As Date = nz(DLookup("fldClientSince", "tblContacts", "fldContactID = " & contactID), NullDate)
                        If clientsince.Date = NullDate Then
                            returnText = returnText.Replace(fld.Key, "")
                        Else
                            returnText = returnText.Replace(fld.Key, clientsince.ToShortDateString())
                        End If
                    End If
                ' Country falls back to the contact's country when the alternate or family record
                ' has none. This is the same fallback rule as city.
                Case enumMergeField.ContactCountry
                    If returnText.Contains(fld.Key) Then
                        Dim country As String = ""
                        If altID > 0 Then
                            country = nz(DLookup("fldCountry", "tblAltContacts", "fldAltContactID = " & altID), "")
                            If country = "" Then
                                country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        ElseIf depID > 0 Then
                            country = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If country = "" Then
                                country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                        Else
                            country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")

                        End If
                        returnText = returnText.Replace(fld.Key, country)
                    End If
                Case enumMergeField.ContactPhoneInt
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldIntPhone", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' The state board number is decrypted from the contact's StateBoardNumber element
                ' and merged with no formatting. A missing contact or element gives an empty
                ' string.
                Case enumMergeField.ContactStateBoardNumber
                    If returnText.Contains(fld.Key) Then
                        Dim sbn As String = String.Empty
                        Dim contactMngr As ContactManager = New ContactManager(contactID, ContactManager.ID_Type.ContactID, OTMy.MyNamespace.CompanyID)
                        If Not contactMngr Is Nothing AndAlso contactMngr.Count > 0 Then
                            If Not contactMngr(0).SensitiveData.Element(XName.Get("StateBoardNumber")) Is Nothing Then sbn = contactMngr(0).SensitiveData.Element(XName.Get("StateBoardNumber")).Value.Decrypt
                        End If
                        returnText = returnText.Replace(fld.Key, sbn)
                    End If
                ' The EDD number is a plain tblContacts column, unlike the encrypted identifiers,
                ' so it is read with DLookup.
                Case enumMergeField.ContactEDDNumber
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldEDDNumber", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' The salutation is resolved by a chain, and each step runs only if the previous
                ' one gave an empty string. The order is: the chosen record's own salutation, then
                ' the contact's print-as name, then the contact's first and last name, then the
                ' contact's company name.
                Case enumMergeField.ContactSalutation
                    If returnText.Contains(fld.Key) Then
                        Dim sal As String = ""
                        If altID > 0 Then
                            sal = nz(DLookup("fldAltSalutation", "tblAltContacts", "fldAltContactID = " & altID), "")
                        ElseIf depID > 0 Then
                            sal = nz(DLookup("fldFamilySalutation", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                        Else
                            sal = Trim(nz(DLookup("fldSalutation", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        ' Every fallback reads the contact's own row, even when the salutation was
                        ' sought on an alternate or family record. Trim makes a value of only
                        ' spaces count as empty.
                        If sal = "" Then
                            sal = Trim(nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        If sal = "" Then
                            ' First and last names are joined with a space and then trimmed. A
                            ' contact with only the last name Smith gives Smith; with neither
                            ' name, the lone space trims to empty and the company name is tried
                            ' next.
                            sal = Trim(nz(DLookup("fldFirstName", "tblContacts", "fldContactID = " & contactID), "") & " " & nz(DLookup("fldLastName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        If sal = "" Then
                            sal = Trim(nz(DLookup("fldCompanyName", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                        returnText = returnText.Replace(fld.Key, sal)
                    End If
                Case enumMergeField.ContactPrintAs
                    If returnText.Contains(fld.Key) Then
                        ' Print-as is merged as stored, without the Trim applied when it serves as
                        ' the salutation fallback.
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldPrintAs", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                ' Outstanding invoice numbers come from one of three sources, in priority order:
                ' invoiceIds2, then invoiceIds, then an overdue query for the contact.
                Case enumMergeField.FirmInvoiceNumbers
                    If returnText.Contains(fld.Key) Then
                        Dim outstandingInvNums As String = ""
                        Dim cnt As Integer = 0
                        ' When invoiceIds2 has items, those invoices are loaded for the contact
                        ' through InvoiceManager and listed in the order the manager holds them.
                        ' invoiceIds is then ignored.
                        If Not invoiceIds2 Is Nothing AndAlso invoiceIds2.Count > 0 Then
                            Using Mngr As New InvoiceManager(contactID, invoiceIds2, False)
                                If Not Mngr Is Nothing AndAlso Mngr.Count > 0 Then
                                    For Each inv In Mngr
                                        ' cnt marks whether an entry has already been written, so
                                        ' numbers are joined with a comma and space and no
                                        ' trailing separator; for example, 101, 107.
                                        If cnt = 0 Then
                                            outstandingInvNums &= inv.InvoiceNumber.ToString()
                                        Else
                                            outstandingInvNums &= ", " & inv.InvoiceNumber.ToString()
                                        End If
                                        cnt += 1
                                    Next
                                End If
                            End Using
                        Else
                            Dim invQry As String = ""
                            ' The ids in invoiceIds are joined into a comma list for an IN clause;
                            ' for example, 5, 9 and 12 become 5, 9, 12. This query applies no
                            ' contact, age or balance filter, so exactly the passed invoices are
                            ' listed, with a null number read as 0.
                            If Not invoiceIds Is Nothing AndAlso invoiceIds.Count() > 0 Then
                                Dim ids As String = ""
                                For Each inv In invoiceIds
                                    If ids <> "" Then
                                        ids &= ", " & inv.ToString
                                    Else
                                        ids = inv.ToString
                                    End If
                                Next
                                invQry = "SELECT ISNULL(fldInvoiceNumber, 0) AS fldInvoiceNumber FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE fldInvoiceID IN ( " & ids & " )"
                            Else
                                ' With neither list, the query keeps this contact's invoices where
                                ' today's date minus fldInvoiceDate exceeds billingInterval, and
                                ' amount plus discount plus finance charge minus summed payments
                                ' from tblPaymentInvoice is above 0.009. Differences under a cent
                                ' therefore do not make an invoice outstanding. Today's date is
                                ' written into the SQL as text.
                                invQry = "SELECT ISNULL(fldInvoiceNumber, 0) AS fldInvoiceNumber FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE '" & Date.Now.Date & "' - fldInvoiceDate > " & billingInterval & " AND (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & contactID

                            End If
                            ' Rows come back in whatever order the query returns them, since there
                            ' is no ORDER BY. No rows leaves the string empty, which blanks the
                            ' key.
                            Dim invTbl As DataTable = ScalarConnection.DTable(invQry)
                            For Each inv In invTbl.Rows
                                If cnt = 0 Then
                                    outstandingInvNums &= inv("fldInvoiceNumber").ToString()
                                Else
                                    outstandingInvNums &= ", " & inv("fldInvoiceNumber").ToString()
                                End If
                                cnt += 1
                            Next
                        End If
                        returnText = returnText.Replace(fld.Key, outstandingInvNums)
                    End If
                ' This uses the same three sources and priority as the invoice-number field, but
                ' lists each invoice's date in short date format. Numbers and dates built from the
                ' same inputs therefore line up entry by entry.
                Case enumMergeField.FirmInvoiceDates
                    If returnText.Contains(fld.Key) Then
                        Dim outstandingInvDates As String = ""
                        Dim cnt As Integer = 0
                        If Not invoiceIds2 Is Nothing AndAlso invoiceIds2.Count > 0 Then
                            Using Mngr As New InvoiceManager(contactID, invoiceIds2, False)
                                If Not Mngr Is Nothing AndAlso Mngr.Count > 0 Then
                                    For Each inv In Mngr
                                        If cnt = 0 Then
                                            outstandingInvDates &= inv.InvoiceDate.ToShortDateString()
                                        Else
                                            outstandingInvDates &= ", " & inv.InvoiceDate.ToShortDateString()
                                        End If
                                        cnt += 1
                                    Next
                                End If
                            End Using
                        Else
                            Dim invDateQry As String = ""
                            If Not invoiceIds Is Nothing AndAlso invoiceIds.Count > 0 Then
                                Dim ids As String = ""
                                For Each inv In invoiceIds
                                    If ids <> "" Then
                                        ids &= ", " & inv.ToString
                                    Else
                                        ids = inv.ToString
                                    End If
                                Next
                                ' ISNULL swaps a null invoice date for a fixed placeholder date,
                                ' which is then printed like any other date.
                                invDateQry = "SELECT ISNULL(fldInvoiceDate, '1/1/1970') AS fldInvoiceDate FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE fldInvoiceID IN ( " & ids & " )"
                            Else
                                invDateQry = "SELECT ISNULL(fldInvoiceDate, '1/1/1970') AS fldInvoiceDate FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE '" & Date.Now.Date & "' - fldInvoiceDate > " & billingInterval & " AND (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & contactID
                            End If
                            Dim invTbl As DataTable = ScalarConnection.DTable(invDateQry)
                            For Each inv In invTbl.Rows
                                If cnt = 0 Then
                                    ' The column arrives as Object, so ToShortDateString is bound
                                    ' at run time on the boxed date value.
                                    outstandingInvDates += inv("fldInvoiceDate").ToShortDateString()
                                Else
                                    outstandingInvDates += ", " & inv("fldInvoiceDate").ToShortDateString()
                                End If
                                cnt += 1
                            Next
                        End If

                        returnText = returnText.Replace(fld.Key, outstandingInvDates)
                    End If
                ' This builds a list of outstanding amounts, each labelled with its invoice number
                ' and date, from invoiceIds2 or, failing that, from every invoice the contact has.
                ' invoiceIds plays no part in this field.
                Case enumMergeField.FirmBalance
                    If returnText.Contains(fld.Key) Then
                        Dim bal As Double = 0.0
                        Dim outstandingInvBal As String = ""
                        Dim cnt As Integer = 0
                        ' With invoiceIds2, each invoice's balance comes from GetInvoiceBalance,
                        ' and only balances above 0.009 are written.
                        If Not invoiceIds2 Is Nothing AndAlso invoiceIds2.Count > 0 Then
                            Using Mngr As New InvoiceManager(contactID, invoiceIds2, False)
                                If Not Mngr Is Nothing AndAlso Mngr.Count > 0 Then
                                    For Each inv In Mngr
                                        bal = GetInvoiceBalance(inv)
                                        If bal > 0.009 Then
                                            If cnt = 0 Then
                                                ' The first entry is the bare amount, such as
                                                ' $40.00, when the manager holds one invoice.
                                                ' Otherwise it reads $40.00 for invoice #101
                                                ' followed by the short date. The test uses
                                                ' Mngr.Count, not the number written, so the long
                                                ' form is used whenever more than one invoice was
                                                ' loaded.
                                                outstandingInvBal &= If(Mngr.Count > 1, bal.ToString("c2") & " for invoice #" & inv.InvoiceNumber.ToString() & " " & inv.InvoiceDate.ToShortDateString(), bal.ToString("c2"))
                                            Else
                                                outstandingInvBal &= ", " & bal.ToString("c2") & " for invoice #" & inv.InvoiceNumber.ToString() & " " & inv.InvoiceDate.ToShortDateString()
                                            End If
                                            cnt += 1
                                        End If
                                    Next
                                End If
                            End Using
                        Else
                            ' Without invoiceIds2, all of the contact's invoices are loaded, and
                            ' each invoice's payments are summed from PaymentInvoiceManager before
                            ' the tests below.
                            Dim Inv As New InvoiceManager(contactID)
                            If Not Inv Is Nothing AndAlso Inv.Count > 0 Then
                                For Each invoice In Inv
                                    Dim theAmountPaid As Double = 0.0
                                    Dim pymt As New PaymentInvoiceManager(invoice.InvoiceID, PaymentInvoiceManager.IDType.InvoiceID, False)
                                    If Not pymt Is Nothing AndAlso pymt.Count > 0 Then
                                        For Each pay In pymt
                                            theAmountPaid += Convert.ToDouble(pay.PIAmount)
                                        Next
                                    End If
                                    ' An invoice is listed only when it passes three tests. It
                                    ' must be at least billingInterval days old, measured against
                                    ' the full InvoiceDate including any time. Invoice_Total minus
                                    ' the summed payments must exceed 0.009. Its Balance must also
                                    ' exceed 0.009. For example, with an interval of 30, an
                                    ' invoice dated exactly 30 days ago at midnight qualifies.
                                    If (Date.Now.Date - invoice.InvoiceDate).TotalDays >= billingInterval Then
                                        If invoice.Invoice_Total - theAmountPaid > 0.009 Then
                                            ' The merged figure is the invoice's Balance property,
                                            ' not the Invoice_Total minus payments difference
                                            ' computed above.
                                            bal = invoice.Balance
                                            If bal > 0.009 Then
                                                If cnt = 0 Then
                                                    outstandingInvBal &= bal.ToString("c2") & " for invoice #" & invoice.InvoiceNumber.ToString() & " " & invoice.InvoiceDate.ToShortDateString()
                                                Else
                                                    outstandingInvBal &= ", " & bal.ToString("c2") & " for invoice #" & invoice.InvoiceNumber.ToString() & " " & invoice.InvoiceDate.ToShortDateString()
                                                End If
                                                cnt += 1
                                            End If

                                        End If
                                    End If
                                Next
                            End If
                        End If

                        returnText = returnText.Replace(fld.Key, outstandingInvBal)
                    End If
                ' This sums Balance over all of the contact's invoices that are at least
                ' billingInterval days old, compared at day precision, and whose total minus
                ' payments exceeds 0.009. invoiceIds and invoiceIds2 are not used.
                Case enumMergeField.FirmCurrentBalance
                    If returnText.Contains(fld.Key) Then
                        Dim bal As Double = 0.0
                        Dim outstandingInvBal As String = ""
                        Dim Inv As New InvoiceManager(contactID)
                        If Not Inv Is Nothing AndAlso Inv.Count > 0 Then
                            For Each invoice In Inv
                                Dim theAmountPaid As Double = 0.0
                                Dim pymt As New PaymentInvoiceManager(invoice.InvoiceID, PaymentInvoiceManager.IDType.InvoiceID, False)
                                If Not pymt Is Nothing AndAlso pymt.Count > 0 Then
                                    For Each pay In pymt
                                        theAmountPaid += Convert.ToDouble(pay.PIAmount)
                                    Next
                                End If
                                If (Date.Now.Date - invoice.InvoiceDate.Date).TotalDays >= billingInterval Then
                                    If invoice.Invoice_Total - theAmountPaid > 0.009 Then
                                        bal += invoice.Balance
                                    End If
                                End If
                            Next
                        End If
                        ' The total is shown in c2 format only when it is above 0.009; for
                        ' example, balances of 25.00 and 15.50 merge as $40.50. A smaller or zero
                        ' total merges as empty.
                        If bal > 0.009 Then outstandingInvBal = bal.ToString("c2")
                        returnText = returnText.Replace(fld.Key, outstandingInvBal)
                    End If
                ' This uses only the overdue query, never invoiceIds or invoiceIds2. It reports
                ' each invoice's age in whole days, because both sides are taken as dates; with an
                ' interval of 30, for example, it might merge 45 for invoice #101, 38 for invoice
                ' #107.
                Case enumMergeField.FirmDaysOverdue
                    If returnText.Contains(fld.Key) Then
                        ' The query returns the number alongside the date, so each age can be
                        ' labelled with its invoice without a second lookup.
                        Dim invDateQry As String = "SELECT ISNULL(fldInvoiceDate, '1/1/1970') AS fldInvoiceDate, ISNULL(fldInvoiceNumber, 0) AS fldInvoiceNumber FROM tblInvoice left join ( select fldPIInvoiceID, sum( fldPIAmount ) as [Amount] from tblPaymentInvoice group by fldPIInvoiceID ) p on p.fldPIInvoiceID = fldInvoiceID WHERE '" & Date.Now.Date & "' - fldInvoiceDate > " & billingInterval & " AND (fldInvoiceAmount + isnull( fldInvoiceDiscount, 0 ) + isnull( fldFinanceChargeAmount, 0 ) - isnull( p.Amount, 0 )) > 0.009 AND fldInvoiceContactID = " & contactID
                        Dim outstandingInvDaysAgo As String = ""
                        Dim invTbl As DataTable = ScalarConnection.DTable(invDateQry)
                        Dim cnt As Integer = 0
                        For Each inv In invTbl.Rows
                            If cnt = 0 Then
                                outstandingInvDaysAgo &= (Date.Now.Date - Convert.ToDateTime(inv("fldInvoiceDate")).Date).TotalDays.ToString() & " for invoice #" & inv("fldInvoiceNumber").ToString()
                            Else
                                outstandingInvDaysAgo &= ", " & (Date.Now.Date - Convert.ToDateTime(inv("fldInvoiceDate")).Date).TotalDays.ToString() & " for invoice #" & inv("fldInvoiceNumber").ToString()
                            End If
                            cnt += 1
                        Next
                        returnText = returnText.Replace(fld.Key, outstandingInvDaysAgo)
                    End If
                Case enumMergeField.ContactMailingListCheck
                    If returnText.Contains(fld.Key) Then
                        Dim replaceText As String = ""
                        Dim addr1 As String = ""
                        Dim addr2 As String = ""
                        Dim addr3 As String = ""
                        Dim city As String = ""
                        Dim state As String = ""
                        Dim zip As String = ""
                        Dim country_temp As String = ""
                        Dim country As String = ""
                        ' The contact's country is read once, up front, for the state fallback
                        ' test in the alternate and family branches.
                        country = nz(DLookup("fldCountry", "tblContacts", "fldContactID = " & contactID), "")
                        If altID > 0 Then
                            addr1 = nz(DLookup("fldAddressLine1", "tblAltContacts", "fldAltContactID = " & altID), "")
                            addr2 = nz(DLookup("fldAddressLine2", "tblAltContacts", "fldAltContactID = " & altID), "")
                            addr3 = nz(DLookup("fldAddressLine3", "tblAltContacts", "fldAltContactID = " & altID), "")
                            city = nz(DLookup("fldCity", "tblAltContacts", "fldAltContactID = " & altID), "")
                            state = nz(DLookup("[State/Province]", "tblAltContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldStateID", "fldAltContactID = " & altID), "")
                            zip = nz(DLookup("fldZip", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' emptyCity is fixed before city falls back to the contact's city, so
                            ' the zip fallback still depends on the alternate's own city.
                            Dim emptyCity As Boolean = city = ""
                            If addr2 = "" AndAlso addr1 = "" Then
                                addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If addr3 = "" AndAlso addr1 = "" Then
                                addr3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If addr1 = "" Then
                                addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            country_temp = nz(DLookup("fldCountry", "tblAltContacts", "fldAltContactID = " & altID), "")
                            ' The state falls back to the contact's state only when the
                            ' alternate's country is empty or matches the contact's, the same rule
                            ' as the single State field.
                            If state = "" AndAlso (country_temp = country Or country_temp = "") Then
                                state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If zip = "" Then
                                If emptyCity Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                            If addr1.Contains(vbLf) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Lf))
                            ElseIf addr1.Contains(vbCr) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Cr))
                            End If
                            If addr1 <> "" Then replaceText &= addr1
                            If addr2 <> "" Then
                                If addr1 <> "" Then
                                    replaceText &= "\par " & addr2
                                Else
                                    replaceText &= addr2
                                End If
                            End If
                            If addr3 <> "" Then
                                If addr1 <> "" Or addr2 <> "" Then
                                    replaceText &= "\par " & addr3
                                Else
                                    replaceText &= addr3
                                End If
                            End If
                            If city <> "" Then
                                ' Or here does not short-circuit, which is harmless because every
                                ' operand is a plain string comparison. The city starts a new line
                                ' only when at least one address line was written.
                                If addr1 <> "" Or addr2 <> "" Or addr3 <> "" Then
                                    replaceText &= "\par " & city
                                Else
                                    replaceText &= city
                                End If
                                If state <> "" Then
                                    replaceText &= ", " & state
                                End If
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf state <> "" Then
                                replaceText &= "\par " & state
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf zip <> "" Then
                                replaceText &= "\par " & zip
                            End If
                        ElseIf depID > 0 Then
                            addr1 = nz(DLookup("fldFamilyAddressLine1", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            addr2 = nz(DLookup("fldFamilyAddressLine2", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            addr3 = nz(DLookup("fldAddressLine3", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            city = nz(DLookup("fldFamilyCity", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            state = nz(DLookup("[State/Province]", "tblFamilyInfo F LEFT JOIN valTblStates S ON S.StateID = F.fldFamilyState", "fldFamilyInfoID = " & depID), "")
                            zip = nz(DLookup("fldFamilyZipCode", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            ' emptyCity is again captured from the family record's own city before
                            ' any fallback, so the family zip fallback follows the same rule as
                            ' the standalone Zip field.
                            Dim emptyCity As Boolean = city = ""
                            If addr1.Contains(vbLf) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Lf))
                            ElseIf addr1.Contains(vbCr) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Cr))
                            End If
                            If addr2 = "" AndAlso addr1 = "" Then
                                addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If addr3 = "" AndAlso addr1 = "" Then
                                addr3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If addr1 = "" Then
                                addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            If city = "" Then
                                city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            End If
                            country_temp = nz(DLookup("fldCountry", "tblFamilyInfo", "fldFamilyInfoID = " & depID), "")
                            If state = "" AndAlso (country_temp = country Or country_temp = "") Then
                                state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            End If
                            If zip = "" Then
                                If emptyCity Then
                                    zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                                End If
                            End If
                            If addr1 <> "" Then replaceText &= addr1
                            If addr2 <> "" Then
                                If addr1 <> "" Then
                                    replaceText &= "\par " & addr2
                                Else
                                    replaceText &= addr2
                                End If
                            End If
                            If addr3 <> "" Then
                                If addr1 <> "" Or addr2 <> "" Then
                                    replaceText &= "\par " & addr3
                                Else
                                    replaceText &= addr3
                                End If
                            End If
                            If city <> "" Then
                                If addr1 <> "" Or addr2 <> "" Or addr3 <> "" Then
                                    replaceText &= "\par " & city
                                Else
                                    replaceText &= city
                                End If
                                If state <> "" Then
                                    replaceText &= ", " & state
                                End If
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf state <> "" Then
                                replaceText &= "\par " & state
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf zip <> "" Then
                                replaceText &= "\par " & zip
                            End If
                        Else
                            addr1 = nz(DLookup("fldAddressLine1", "tblContacts", "fldContactID = " & contactID), "")
                            addr2 = nz(DLookup("fldAddressLine2", "tblContacts", "fldContactID = " & contactID), "")
                            addr3 = nz(DLookup("fldAddressLine3", "tblContacts", "fldContactID = " & contactID), "")
                            city = nz(DLookup("fldCity", "tblContacts", "fldContactID = " & contactID), "")
                            state = nz(DLookup("[State/Province]", "tblContacts C LEFT JOIN valTblStates S ON S.StateID = C.fldState", "fldContactID = " & contactID), "")
                            zip = nz(DLookup("fldZipCode", "tblContacts", "fldContactID = " & contactID), "")
                            If addr1.Contains(vbLf) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Lf))
                            ElseIf addr1.Contains(vbCr) Then
                                addr1 = addr1.Substring(0, addr1.IndexOf(ControlChars.Cr))
                            End If
                            If addr1 <> "" Then replaceText &= addr1
                            If addr2 <> "" Then
                                If addr1 <> "" Then
                                    replaceText &= "\par " & addr2
                                Else
                                    replaceText &= addr2
                                End If
                            End If
                            If addr3 <> "" Then
                                If addr1 <> "" Or addr2 <> "" Then
                                    replaceText &= "\par " & addr3
                                Else
                                    replaceText &= addr3
                                End If
                            End If
                            If city <> "" Then
                                If addr1 <> "" Or addr2 <> "" Or addr3 <> "" Then
                                    replaceText &= "\par " & city
                                Else
                                    replaceText &= city
                                End If
                                If state <> "" Then
                                    replaceText &= ", " & state
                                End If
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf state <> "" Then
                                replaceText &= "\par " & state
                                If zip <> "" Then
                                    replaceText &= " " & zip
                                End If
                            ElseIf zip <> "" Then
                                replaceText &= "\par " & zip
                            End If
                        End If
                        returnText = returnText.Replace(fld.Key, replaceText)
                    End If
                ' The five custom fields are plain contact columns, fldCustom1 through fldCustom5,
                ' merged as stored.
                Case enumMergeField.ContactCustom1
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustom1", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactCustom2
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustom2", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactCustom3
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustom3", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactCustom4
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustom4", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactCustom5
                    If returnText.Contains(fld.Key) Then
                        returnText = returnText.Replace(fld.Key, nz(DLookup("fldCustom5", "tblContacts", "fldContactID = " & contactID), ""))
                    End If
                Case enumMergeField.ContactMainPhone
                    If returnText.Contains(fld.Key) Then
                        ' The main phone falls back in order: main phone, then home phone, then
                        ' work phone, which may be empty. The chosen column is looked up a second
                        ' time to produce the replacement.
                        If nz(DLookup("fldMainPhone", "tblContacts", "fldContactID = " & contactID), "") = "" Then
                            If nz(DLookup("fldHomePhone", "tblContacts", "fldContactID = " & contactID), "") = "" Then
                                returnText = returnText.Replace(fld.Key, nz(DLookup("fldWorkPhone", "tblContacts", "fldContactID = " & contactID), ""))
                            Else
                                returnText = returnText.Replace(fld.Key, nz(DLookup("fldHomePhone", "tblContacts", "fldContactID = " & contactID), ""))
                            End If
                        Else
                            returnText = returnText.Replace(fld.Key, nz(DLookup("fldMainPhone", "tblContacts", "fldContactID = " & contactID), ""))
                        End If
                    End If
                Case enumMergeField.ContactStateID
                    If returnText.Contains(fld.Key) Then
                        Dim stateIdNumber As String = String.Empty
                        ' The state id number is decrypted from the contact's StateID element, and
                        ' a missing contact or element merges as empty. altID and depID do not
                        ' affect this field.
                        Dim contactMngr As ContactManager = New ContactManager(contactID, ContactManager.ID_Type.ContactID, OTMy.MyNamespace.CompanyID)
                        If Not contactMngr Is Nothing AndAlso contactMngr.Count > 0 Then
                            If Not contactMngr(0).SensitiveData.Element(XName.Get("StateID")) Is Nothing Then stateIdNumber = contactMngr(0).SensitiveData.Element(XName.Get("StateID")).Value.Decrypt
                        End If
                        returnText = returnText.Replace(fld.Key, stateIdNumber)
                    End If
            End Select
        Next

        ' The result holds every handled key replaced by its value or by an empty string. Keys for
        ' ids with no Case here remain as written.
        Return returnText

    End Function

End Class
