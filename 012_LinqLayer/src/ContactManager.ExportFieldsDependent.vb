' Builds the SQL text that exports family or dependent rows from tblFamilyInfo, together with data
' from each row's contact and lookup tables. Boolean flags on the object pick the columns.
' ToString wraps the column list from GetFieldList in a fixed FROM clause whose join aliases the
' list depends on. ForBizActions switches between two layouts. One is a short list with a row
' number and lowercase aliases; the other starts with fixed ID columns and uses bracketed headers.
' Column order follows the order of the If blocks, and custom column headers are read from the
' database each time the list is built.
Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)

    Partial Public Class ExportFieldsDependent
        ''' <summary>
        ''' Returns the runnable query text, not a description: the selected columns followed by the
        ''' fixed joins, with no WHERE or ORDER BY, so any filtering has to be appended to the
        ''' returned string.
        ''' </summary>
        Public Overrides Function ToString() As String

            Dim sFieldList As String = ""

            ' In ForBizActions mode a rownum column numbered in c.fldContactID order comes first,
            ' with its own trailing comma. Several family rows of one contact tie on that ID, so
            ' their numbers among themselves follow no fixed order.
            If Me.ForBizActions Then
                sFieldList = "ROW_NUMBER() OVER (ORDER BY c.fldContactID) rownum, "
            End If
            ' The rownum prefix already ends in ", ", so GetFieldList must not start its list with
            ' a comma; its separator check relies on starting from an empty string in this mode.
            sFieldList = sFieldList & GetFieldList()

            ' Every join is a LEFT JOIN from tblFamilyInfo (dp), so a dp row is kept even when its
            ' contact or a lookup row is missing, and those columns then come back NULL. A joined
            ' table with several matching rows would repeat the dp row once per match. The aliases
            ' (dp, c, ci, p, i, s, t, e, p1-p3, r, bc, am, bm) are the ones GetFieldList writes,
            ' so renaming one here means changing it there too. The state subquery renames
            ' [State/Province] to StateName so the column can be written without brackets, and the
            ' text ends in a space so anything appended stays separated.
            Return String.Format("SELECT {0} " &
                                 "FROM tblFamilyInfo dp " &
                                 "LEFT JOIN tblContacts c on dp.fldContactID = c.fldContactID " &
                                 "LEFT JOIN ContactInformation ci On c.fldContactID = ci.ContactID " &
                                 "LEFT JOIN valtblProfessions p ON dp.fldProfessionID = p.fldProfessionID " &
                                 "LEFT JOIN valtblIndustry i ON c.fldIndustryID = i.fldIndustryID " &
                                 "LEFT JOIN (SELECT StateID, [State/Province] as StateName FROM valtblStates) s ON c.fldState = s.StateID " &
                                 "LEFT JOIN valtblContactTypes t ON c.fldContactTypeID = t.fldContactTypeID " &
                                 "LEFT JOIN valtblEntityTypes e ON c.fldEntityTypeID = e.fldEntityTypeID " &
                                 "LEFT JOIN valtblProductLines p1 ON c.fldProductLine1ID = p1.fldProductLineID " &
                                 "LEFT JOIN valtblProductLines p2 ON c.fldProductLine2ID = p2.fldProductLineID " &
                                 "LEFT JOIN valtblProductLines p3 ON c.fldProductLine3ID = p3.fldProductLineID " &
                                 "LEFT JOIN valTblFamilyRelationships r on dp.fldRelationshipTypeID = r.fldFamilyRelationID " &
                                 "LEFT JOIN tblContacts bc ON c.fldBillingContactID = bc.fldContactID " &
                                 "LEFT JOIN tblEmployees am ON c.fldAssignedEmpID = am.fldEmployeeID " &
                                 "LEFT JOIN tblEmployees bm ON c.fldBillingManagerID = bm.fldEmployeeID ",
                                 sFieldList)
        End Function

        ''' <summary>
        ''' Builds the comma-separated column list by testing one flag after another. Before each
        ''' fragment it adds ", " only when the list is already non-empty, which keeps a leading or
        ''' doubled comma out of the result.
        ''' </summary>
        Private Function GetFieldList() As String
            Dim sFields As String = String.Empty

            ' Business-actions layout: only these twelve flags are read here, and the list starts
            ' empty, so the first selected column gets no comma. Aliases are short, lowercase and
            ' unbracketed, unlike the other layout's headers.
            If Me.ForBizActions Then
                If Me.EmailAddress Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "case when isnull(dp.fldEmail, '') <> '' then dp.fldEmail else '' end as email"
                End If
                If Me.FirstName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFirstName as firstname"
                End If
                If Me.LastName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldLastName as lastname"
                End If
                If Me.EntityType Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Same source column as [Entity Type] in the other layout, exported here under
                    ' the alias type.
                    sFields = sFields & "e.fldEntityTypeDesc as type"
                End If
                If Me.CompanyName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldCompanyName as company"
                End If
                If Me.Address1 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyAddressLine1 as addr1"
                End If
                If Me.Address2 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyAddressLine2 as addr2"
                End If
                If Me.City Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyCity as city"
                End If
                If Me.State Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' StateName comes from the state subquery and is NULL when c.fldState has no
                    ' matching StateID or the row has no contact.
                    sFields = sFields & "s.StateName as state"
                End If
                If Me.Zip Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyZipCode as zip"
                End If
                If Me.MainPhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' In this layout only the main phone number is exported; the other layout adds
                    ' its extension as a second column.
                    sFields = sFields & "c.fldMainPhone as phone"
                End If
                If Me.Fax Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFaxNumber as fax"
                End If
            Else
                ' Standard layout: three fixed columns always lead the list, so sFields is never
                ' empty from here on and every later fragment gets a leading comma. The middle
                ' column is the literal 2, repeated on every row under the header [Contact Type].
                sFields = "dp.fldContactID, 2 as [Contact Type], dp.fldFamilyInfoID as [AltOrDeptID]"
                If Me.CompanyName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldCompanyName as [Company Name]"
                End If
                ' Print As is read from the contact row (c), so every family row of one contact
                ' shows the same value.
                If Me.PrintAs Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldPrintAs as [Print As]"
                End If
                If Me.Salutation Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Salutation and the name and address columns that follow come from the family
                    ' row itself (dp), not from the contact.
                    sFields = sFields & "dp.fldFamilySalutation as Salutation"
                End If
                If Me.FirstName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFirstName as [First Name]"
                End If
                If Me.LastName Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldLastName as [Last Name]"
                End If
                If Me.Address1 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyAddressLine1 as [Address 1]"
                End If
                If Me.Address2 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyAddressLine2 as [Address 2]"
                End If
                If Me.Address3 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldAddressLine3 as [Address 3]"
                End If
                If Me.City Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFamilyCity as City"
                End If
                If Me.State Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "s.StateName as State"
                End If
                If Me.Zip Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & " dp.fldFamilyZipCode as Zip"
                End If
                If Me.Country Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Country is taken from the contact row, unlike City, State and Zip, which
                    ' come from the family row or the state lookup.
                    sFields = sFields & "c.fldCountry as Country"
                End If
                If Me.EmailAddress Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "case when isnull(dp.fldEmail, '') <> '' then dp.fldEmail else '' end as email"
                End If
                If Me.TwitterPage Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' The three social page links come from ContactInformation (ci), joined on the
                    ' contact ID, and are NULL when no ci row exists.
                    sFields = sFields & "ci.TwitterPageLink as TwitterPage"
                End If
                If Me.FacebookPage Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "ci.FacebookPageLink as FacebookPage"
                End If
                If Me.LinkedInPage Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "ci.LinkedInPageLink as LinkedInPage"
                End If
                If Me.AccountNum Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldAccountNumber as [Account Number]"
                End If
                If Me.MainPhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' One flag adds two columns, the main phone and then its extension. The second
                    ' fragment carries its own ", " because the separator check runs only once per
                    ' block.
                    sFields = sFields & "c.fldMainPhone as [Main Phone]"
                    sFields = sFields & ", c.fldMainExtension as [Main Ext]"
                End If
                If Me.HomePhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldHomePhone as [Home Phone]"
                End If
                If Me.WorkPhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' As with MainPhone, this flag adds two columns: the work phone and then its
                    ' extension.
                    sFields = sFields & "dp.fldWorkPhone as [Work Phone]"
                    sFields = sFields & ", dp.fldWorkPhoneExt as [Work Ext]"
                End If
                If Me.MobilePhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldMobileNumber as [Mobile Phone]"
                End If
                If Me.Pager Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldPager as Pager"
                End If
                If Me.Fax Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldFaxNumber as [Fax Phone]"
                End If
                If Me.AltPhoneDesc Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Adds a constant empty-string column: the header appears in the export but no
                    ' table data is read. IntPhone, FEIN, SocialSecNum and StateIDNum work the
                    ' same way.
                    sFields = sFields & "'' as [Extra Phone]"
                End If
                If Me.IntPhone Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "'' as International"
                End If
                If Me.BillingContact Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' bc is a second join to tblContacts on fldBillingContactID, so this is the
                    ' billing contact's company name, NULL when none is set.
                    sFields = sFields & "bc.fldCompanyName as BillingContact"
                End If
                If Me.AccountManager Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' am and bm are two separate joins to tblEmployees, on the assigned employee
                    ' and the billing manager; each yields that employee's FullName.
                    sFields = sFields & "am.FullName as AcctMgr"
                End If
                If Me.BillingManager Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "bm.FullName as BillMgr"
                End If
                If Me.WebAddress Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "case when isnull(c.fldWebAddress, '') <> '' then " &
                                        "SUBSTRING(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1), " &
                                            "CHARINDEX(':', SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, " &
                                                "LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1)) -4, 255) " &
                                    "else '' end " &
                                    "as [Web Address]"
                End If
                If Me.BirthDate Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldBirthDate as DOB"
                End If
                If Me.EDDNum Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldEDDNumber as EDDNumber"
                End If
                If Me.FEIN Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "'' as FEIN"
                End If
                If Me.SocialSecNum Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' isnull('', '') always evaluates to '', so the SSN column is a constant empty
                    ' string.
                    sFields = sFields & "isnull('', '') as SSN"
                End If
                If Me.FYEnding Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldFYEnding as FYEnding"
                End If
                If Me.Profession Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Profession comes through dp.fldProfessionID, not through the contact, so it
                    ' belongs to the family member.
                    sFields = sFields & "p.fldProfession as Profession"
                End If
                If Me.ContactType Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "t.fldContactType as ContactType"
                End If
                If Me.EntityType Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "e.fldEntityTypeDesc as [Entity Type]"
                End If
                If Me.StateBoardNum Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldStateBoardNumber as StateBoardNumber"
                End If
                If Me.StateIDNum Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "isNull('', '') as StateIDNum"
                End If
                If Me.Title Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' Title is the family relationship description from the r join, not a field
                    ' stored on the row itself.
                    sFields = sFields & "r.fldFamilyRelationDesc as Title"
                End If
                If Me.Notes Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldNotes as Notes"
                End If
                If Me.Industry Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "i.fldIndustry as Industry"
                End If
                If Me.ClientSince Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "c.fldClientSince as ClientSince"
                End If
                If Me.ProductLine1 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "p1.fldProductLine as ProductLine1"
                End If
                If Me.ProductLine2 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "p2.fldProductLine as ProductLine2"
                End If
                If Me.ProductLine3 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "p3.fldProductLine as ProductLine3"
                End If
                If Me.Custom1 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' The header is read from fldCustom1Label in tblMyCompanyInfo through
                    ' Utility.DLookup. It then passes through Utility.ne with "Custom1" and
                    ' Utility.Strip before being placed in brackets. Each selected custom flag
                    ' triggers its own lookup every time the list is built.
                    sFields = sFields & "dp.fldCustom1 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom1Label", "tblMyCompanyInfo", ""), "Custom1")) & "]"
                End If
                If Me.Custom2 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldCustom2 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom2Label", "tblMyCompanyInfo", ""), "Custom2")) & "]"
                End If
                If Me.Custom3 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldCustom3 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom3Label", "tblMyCompanyInfo", ""), "Custom3")) & "]"
                End If
                If Me.Custom4 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldCustom4 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom4Label", "tblMyCompanyInfo", ""), "Custom4")) & "]"
                End If
                If Me.Custom5 Then
                    If sFields <> "" Then sFields = sFields & ", "
                    sFields = sFields & "dp.fldCustom5 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom5Label", "tblMyCompanyInfo", ""), "Custom5")) & "]"
                End If
                If Me.TaxRegionID Then
                    If sFields <> "" Then sFields = sFields & ", "
                    ' TaxRegionID comes from ContactInformation, so it is NULL for family rows
                    ' whose contact has no ci row.
                    sFields = sFields & "ci.TaxRegionID as TaxRegionID"
                End If
            End If

            Return sFields
        End Function

        ''' <summary>
        ''' Standard layout only: adds am.FullName as AcctMgr, looked up through the contact's
        ''' fldAssignedEmpID.
        ''' </summary>
        Public Property AccountManager() As Boolean
            Get
                Return _AccountManager
            End Get
            Set(value As Boolean)
                _AccountManager = value
            End Set
        End Property

        Public Property AltPhone() As Boolean
            Get
                Return _AltPhone
            End Get
            Set(value As Boolean)
                _AltPhone = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only: adds an empty [Extra Phone] column.
        ''' </summary>
        Public Property AltPhoneDesc() As Boolean
            Get
                Return _AltPhoneDesc
            End Get
            Set(value As Boolean)
                _AltPhoneDesc = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only: adds the billing contact's company name through the bc join.
        ''' </summary>
        Public Property BillingContact() As Boolean
            Get
                Return _BillingContact
            End Get
            Set(value As Boolean)
                _BillingContact = value
            End Set
        End Property

        Public Property BillingManager() As Boolean
            Get
                Return _BillingManager
            End Get
            Set(value As Boolean)
                _BillingManager = value
            End Set
        End Property

        Public Property BirthDate() As Boolean
            Get
                Return _BirthDate
            End Get
            Set(value As Boolean)
                _BirthDate = value
            End Set
        End Property

        Public Property ClientSince() As Boolean
            Get
                Return _ClientSince
            End Get
            Set(value As Boolean)
                _ClientSince = value
            End Set
        End Property

        Public Property ContactType() As Boolean
            Get
                Return _ContactType
            End Get
            Set(value As Boolean)
                _ContactType = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts. The source column is e.fldEntityTypeDesc in each, exported as type
        ''' or as [Entity Type].
        ''' </summary>
        Public Property EntityType() As Boolean
            Get
                Return _EntityType
            End Get
            Set(value As Boolean)
                _EntityType = value
            End Set
        End Property

        Public Property Profession() As Boolean
            Get
                Return _Profession
            End Get
            Set(value As Boolean)
                _Profession = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only. Custom1 through Custom5 each add a dp column whose header text is
        ''' looked up when GetFieldList runs.
        ''' </summary>
        Public Property Custom1() As Boolean
            Get
                Return _Custom1
            End Get
            Set(value As Boolean)
                _Custom1 = value
            End Set
        End Property

        Public Property Custom2() As Boolean
            Get
                Return _Custom2
            End Get
            Set(value As Boolean)
                _Custom2 = value
            End Set
        End Property

        Public Property Custom3() As Boolean
            Get
                Return _Custom3
            End Get
            Set(value As Boolean)
                _Custom3 = value
            End Set
        End Property

        Public Property Custom4() As Boolean
            Get
                Return _Custom4
            End Get
            Set(value As Boolean)
                _Custom4 = value
            End Set
        End Property

        Public Property Custom5() As Boolean
            Get
                Return _Custom5
            End Get
            Set(value As Boolean)
                _Custom5 = value
            End Set
        End Property

        Public Property EDDNum() As Boolean
            Get
                Return _EDDNum
            End Get
            Set(value As Boolean)
                _EDDNum = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts, with the same NULL-to-empty CASE expression and the alias email.
        ''' </summary>
        Public Property EmailAddress() As Boolean
            Get
                Return _EmailAddress
            End Get
            Set(value As Boolean)
                _EmailAddress = value
            End Set
        End Property

        Public Property FYEnding() As Boolean
            Get
                Return _FYEnding
            End Get
            Set(value As Boolean)
                _FYEnding = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts: dp.fldFaxNumber as fax or as [Fax Phone].
        ''' </summary>
        Public Property Fax() As Boolean
            Get
                Return _Fax
            End Get
            Set(value As Boolean)
                _Fax = value
            End Set
        End Property

        Public Property HomePhone() As Boolean
            Get
                Return _HomePhone
            End Get
            Set(value As Boolean)
                _HomePhone = value
            End Set
        End Property

        Public Property IntPhone() As Boolean
            Get
                Return _IntPhone
            End Get
            Set(value As Boolean)
                _IntPhone = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts. It adds one column in business-actions mode and two, number plus
        ''' extension, in the standard layout.
        ''' </summary>
        Public Property MainPhone() As Boolean
            Get
                Return _MainPhone
            End Get
            Set(value As Boolean)
                _MainPhone = value
            End Set
        End Property

        Public Property MobilePhone() As Boolean
            Get
                Return _MobilePhone
            End Get
            Set(value As Boolean)
                _MobilePhone = value
            End Set
        End Property

        Public Property Pager() As Boolean
            Get
                Return _Pager
            End Get
            Set(value As Boolean)
                _Pager = value
            End Set
        End Property

        Public Property ProductLine1() As Boolean
            Get
                Return _ProductLine1
            End Get
            Set(value As Boolean)
                _ProductLine1 = value
            End Set
        End Property

        Public Property ProductLine2() As Boolean
            Get
                Return _ProductLine2
            End Get
            Set(value As Boolean)
                _ProductLine2 = value
            End Set
        End Property

        Public Property ProductLine3() As Boolean
            Get
                Return _ProductLine3
            End Get
            Set(value As Boolean)
                _ProductLine3 = value
            End Set
        End Property

        Public Property QBListID() As Boolean
            Get
                Return _QBListID
            End Get
            Set(value As Boolean)
                _QBListID = value
            End Set
        End Property

        Public Property SocialSecNum() As Boolean
            Get
                Return _SocialSecNum
            End Get
            Set(value As Boolean)
                _SocialSecNum = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts; it relies on the renamed StateName column from the state subquery
        ''' in ToString.
        ''' </summary>
        Public Property State() As Boolean
            Get
                Return _State
            End Get
            Set(value As Boolean)
                _State = value
            End Set
        End Property

        Public Property StateBoardNum() As Boolean
            Get
                Return _StateBoardNum
            End Get
            Set(value As Boolean)
                _StateBoardNum = value
            End Set
        End Property

        Public Property StateIDNum() As Boolean
            Get
                Return _StateIDNum
            End Get
            Set(value As Boolean)
                _StateIDNum = value
            End Set
        End Property

        Public Property TaxRegionID() As Boolean
            Get
                Return _TaxRegionID
            End Get
            Set(value As Boolean)
                _TaxRegionID = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only: exports the family relationship description under the header
        ''' Title.
        ''' </summary>
        Public Property Title() As Boolean
            Get
                Return _Title
            End Get
            Set(value As Boolean)
                _Title = value
            End Set
        End Property

        Public Property TwitterPage() As Boolean
            Get
                Return _TwitterPage
            End Get
            Set(value As Boolean)
                _TwitterPage = value
            End Set
        End Property

        Public Property FacebookPage() As Boolean
            Get
                Return _FacebookPage
            End Get
            Set(value As Boolean)
                _FacebookPage = value
            End Set
        End Property

        Public Property LinkedInPage() As Boolean
            Get
                Return _LinkedInPage
            End Get
            Set(value As Boolean)
                _LinkedInPage = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only: enables the '#' and ':' substring expression that builds [Web
        ''' Address].
        ''' </summary>
        Public Property WebAddress() As Boolean
            Get
                Return _WebAddress
            End Get
            Set(value As Boolean)
                _WebAddress = value
            End Set
        End Property

        ''' <summary>
        ''' Standard layout only: adds two columns, the work phone and its extension.
        ''' </summary>
        Public Property WorkPhone() As Boolean
            Get
                Return _WorkPhone
            End Get
            Set(value As Boolean)
                _WorkPhone = value
            End Set
        End Property

        ''' <summary>
        ''' Read in both layouts: dp.fldFamilyZipCode as zip or as Zip.
        ''' </summary>
        Public Property Zip() As Boolean
            Get
                Return _Zip
            End Get
            Set(value As Boolean)
                _Zip = value
            End Set
        End Property
    End Class

End Class
