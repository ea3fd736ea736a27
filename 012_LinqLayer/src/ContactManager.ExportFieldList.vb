' Builds the comma-separated column list of a SQL SELECT for exporting contacts, choosing each
' column from a Boolean flag on ExportFields. The ForBizActions flag picks one of two layouts. One
' is a short list with lowercase aliases. The other starts with three fixed columns and uses
' bracketed display names. Columns are appended in the fixed order of the If blocks, so the
' export's column order never depends on the order the flags were set. The text refers to table
' aliases such as c, s, e, ci, t, p, i, bc, am, bm and p1 to p3, which the query it is placed into
' has to define.
Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)

    Partial Public Class ExportFields

        ''' <summary>
        ''' Reads the flags afresh on every call and builds a new string each time with nothing
        ''' cached, so a flag changed between two calls shows up in the next result.
        ''' </summary>
        Private Function GetFieldList() As String
            ' fieldList starts as Nothing, and Visual Basic string comparison treats Nothing as
            ' equal to "". The first `fieldList <> ""` check is therefore False and writes no
            ' leading comma, and `&=` on Nothing yields only the appended text. In the
            ' ForBizActions branch, if no flag is set, the method returns Nothing rather than an
            ' empty string.
            Dim fieldList As String
            ' The short layout offers twelve columns with lowercase aliases. Email comes first
            ' here, whereas in the long layout it follows Country. Address3, Country, PrintAs, the
            ' extra phones and the lookup-table fields are not offered in this branch.
            If ForBizActions Then
                If EmailAddress Then
                    ' This separator check, repeated before every column, writes ", " only when
                    ' the list already holds something, so columns are joined with no leading or
                    ' trailing comma.
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "case when isnull(c.fldEmailAddress, '') = '' then '' else case when charindex('@', c.fldEmailAddress, 0) = 0 then '' when charindex('#', c.fldEmailAddress, 0) = 0 then c.fldEmailAddress else case when substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)) like 'mailto:%' then substring(substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)), 8, charindex('#', c.fldemailaddress, 0)) else substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)) end end end as email"
                End If

                If FirstName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFirstName as firstname"
                End If

                If LastName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldLastName as lastname"
                End If

                If EntityType Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The entity type description comes from the e alias, not from c, and is
                    ' exported here under the short alias type.
                    fieldList &= "e.fldEntityTypeDesc as type"
                End If

                If CompanyName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldCompanyName as company"
                End If

                If Address1 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAddressLine1 as addr1"
                End If

                If Address2 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAddressLine2 as addr2"
                End If

                If City Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldCity as city"
                End If

                If State Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The state name is taken from the s alias rather than from a column of c, so
                    ' it is filled only where that alias is joined.
                    fieldList &= "s.StateName as state"
                End If

                If Zip Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldZipCode as zip"
                End If

                If MainPhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldMainPhone as phone"
                End If

                If Fax Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFaxPhone as fax"
                End If
            Else
                ' This layout always begins with three fixed columns: the contact ID, a constant 0
                ' named [Contact Type], and an empty string named [AltOrDeptID], since isNull('',
                ' '') always yields ''. Because fieldList is never empty after this line, every
                ' later separator check in this branch adds ", ".
                fieldList = "c.fldContactID, 0 as [Contact Type], isNull('', '') as [AltOrDeptID]"
                If CompanyName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The bracketed aliases allow spaces in the exported column headings, which
                    ' the short layout avoids by using single lowercase words.
                    fieldList &= "c.fldCompanyName as [Company Name]"
                End If

                If PrintAs Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' PrintAs and Salutation are offered only in this layout.
                    fieldList &= "c.fldPrintAs as [Print As]"
                End If

                If Salutation Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldSalutation as Salutation"
                End If

                If FirstName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFirstName as [First Name]"
                End If

                If LastName Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldLastName as [Last Name]"
                End If

                If Address1 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAddressLine1 as [Address 1]"
                End If

                If Address2 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAddressLine2 as [Address 2]"
                End If

                If Address3 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAddressLine3 as [Address 3]"
                End If

                If City Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldCity as City"
                End If

                If State Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "s.StateName as State"
                End If

                If Zip Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldZipCode as Zip"
                End If

                If Country Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldCountry as Country"
                End If

                If EmailAddress Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The email cleanup is the same expression as in the short layout. Here it
                    ' sits after Country and keeps the lowercase alias email, unlike the display
                    ' names around it.
                    fieldList &= "case when isnull(c.fldEmailAddress, '') = '' then '' else case when charindex('@', c.fldEmailAddress, 0) = 0 then '' when charindex('#', c.fldEmailAddress, 0) = 0 then c.fldEmailAddress else case when substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)) like 'mailto:%' then substring(substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)), 8, charindex('#', c.fldemailaddress, 0)) else substring(c.fldEmailAddress, 0, charindex('#', c.fldemailaddress, 0)) end end end as email"
                End If
                If TwitterPage Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The Twitter, Facebook and LinkedIn links and TaxRegionID are read from the
                    ' ci alias, not from the main contact row c.
                    fieldList &= "ci.TwitterPageLink as TwitterPage"
                End If
                If FacebookPage Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "ci.FacebookPageLink as FacebookPage"
                End If
                If LinkedInPage Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "ci.LinkedInPageLink as LinkedInPage"
                End If
                If AccountNum Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldAccountNumber as [Account Number]"
                End If

                If MainPhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' MainPhone emits two columns, the number and its extension. The second
                    ' carries its own leading ", " because the separator check above only covers
                    ' the first.
                    fieldList &= "c.fldMainPhone as [Main Phone]"
                    fieldList &= ", c.fldMainExtension as [Main Ext]"
                End If

                If HomePhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldHomePhone as [Home Phone]"
                End If

                If WorkPhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldWorkPhone as [Work Phone]"
                    ' WorkPhone follows the same two-column pattern as MainPhone, adding the work
                    ' extension right after the number.
                    fieldList &= ", c.fldWorkExtension as [Work Ext]"
                End If

                If MobilePhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldMobilePhone as [Mobile Phone]"
                End If

                If Pager Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldPager as Pager"
                End If

                If Fax Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFaxPhone as [Fax Phone]"
                End If

                If AltPhoneDesc Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The AltPhoneDesc flag exports fldExtraPhone1 under [Extra Phone], so when
                    ' adding fields, match flags to columns by these lines rather than by the flag
                    ' names.
                    fieldList &= "c.fldExtraPhone1 as [Extra Phone]"
                End If

                If IntPhone Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldIntPhone as International"
                End If

                If BillingContact Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' BillingContact exports the company name from a second contact row aliased
                    ' bc. The am and bm aliases supply full names for the account and billing
                    ' managers.
                    fieldList &= "bc.fldCompanyName as BillingContact"
                End If

                If AccountManager Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "am.FullName as AcctMgr"
                End If

                If BillingManager Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "bm.FullName as BillMgr"
                End If

                If WebAddress Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If

                    fieldList &=
                        "case when isnull(c.fldWebAddress, '') <> '' then " &
                        "SUBSTRING(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1), " &
                        "CHARINDEX(':', SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1)) -4, 255) else '' end as [Web Address]"
                End If

                If BirthDate Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldDOB as DOB"
                End If

                If EDDNum Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldEDDNumber as EDDNumber"
                End If

                If FEIN Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFEIN as FEIN"
                End If

                If SocialSecNum Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldSocialSecurityNum as SSN"
                End If

                If FYEnding Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldFYEnding as FYEnding"
                End If

                If Profession Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' Profession, ContactType, Industry and the product lines come from lookup
                    ' rows aliased p, t, i and p1 to p3.
                    fieldList &= "p.fldProfession as Profession"
                End If

                If ContactType Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' This ContactType column is the looked-up description from t. It is distinct
                    ' from the constant 0 column named [Contact Type] that opens this layout, and
                    ' the two names differ only by the space.
                    fieldList &= "t.fldContactType as ContactType"
                End If

                If EntityType Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' EntityType exists in both layouts with different aliases, type in the short
                    ' layout and [Entity Type] here, so output consumers must expect either
                    ' heading.
                    fieldList &= "e.fldEntityTypeDesc as [Entity Type]"
                End If

                If StateBoardNum Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldStateBoardNumber as StateBoardNumber"
                End If

                If StateIDNum Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldStateID as StateIDNum"
                End If

                If Title Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldTitle as Title"
                End If

                If Notes Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldNotes as Notes"
                End If

                If Industry Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "i.fldIndustry as Industry"
                End If

                If ClientSince Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "c.fldClientSince as ClientSince"
                End If

                If ProductLine1 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' Three separate aliases, p1, p2 and p3, let three product lines be read in
                    ' one row. Each flag adds only its own column.
                    fieldList &= "p1.fldProductLine as ProductLine1"
                End If
                If ProductLine2 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "p2.fldProductLine as ProductLine2"
                End If
                If ProductLine3 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    fieldList &= "p3.fldProductLine as ProductLine3"
                End If

                If Custom1 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' The heading for a custom column is read while the list is built.
                    ' Utility.DLookup fetches fldCustom1Label from tblMyCompanyInfo, the result
                    ' and "Custom1" are passed to Utility.ne, and Utility.Strip processes that
                    ' value before it is wrapped in brackets. Each checked custom field makes its
                    ' own DLookup call, so all five checked means five lookups per build.
                    fieldList = fieldList & "c.fldCustom1 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom1Label", "tblMyCompanyInfo", ""), "Custom1")) & "]"
                End If

                If Custom2 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' This follows the Custom1 pattern with fldCustom2Label, and "Custom2" passed
                    ' as the second argument to Utility.ne.
                    fieldList = fieldList & "c.fldCustom2 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom2Label", "tblMyCompanyInfo", ""), "Custom2")) & "]"
                End If

                If Custom3 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' This follows the Custom1 pattern with fldCustom3Label and "Custom3".
                    fieldList = fieldList & "c.fldCustom3 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom3Label", "tblMyCompanyInfo", ""), "Custom3")) & "]"
                End If

                If Custom4 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' This follows the Custom1 pattern with fldCustom4Label and "Custom4".
                    fieldList = fieldList & "c.fldCustom4 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom4Label", "tblMyCompanyInfo", ""), "Custom4")) & "]"
                End If

                If Custom5 Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' This follows the Custom1 pattern with fldCustom5Label and "Custom5".
                    fieldList = fieldList & "c.fldCustom5 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom5Label", "tblMyCompanyInfo", ""), "Custom5")) & "]"
                End If

                If TaxRegionID Then
                    If fieldList <> "" Then
                        fieldList &= ", "
                    End If
                    ' TaxRegionID is the last column of the long layout and is read from the ci
                    ' alias.
                    fieldList &= "ci.TaxRegionID as TaxRegionID"
                End If

            End If
            ' The result holds only column expressions with their aliases, with no SELECT keyword,
            ' FROM clause or trailing comma.
            Return fieldList
        End Function

    End Class

End Class
