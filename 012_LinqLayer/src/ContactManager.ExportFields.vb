' Records which contact columns to export and turns that selection into a comma-separated field
' list. ExportFields keeps one Boolean per column. Callers set the flags and then call
' GetFieldString, which tests them in a fixed order and appends a fragment for each True flag.
' With ForBizActions set it emits short lowercase names for twelve of the flags. Otherwise it
' emits SQL select expressions with column aliases, which refer to table aliases (c, s, ci, bc,
' am, bm, p, t, e, i, p1 to p3) that the enclosing query must define. ExportFieldsAlt stores a
' similar set of flags as plain properties over explicit backing fields.
Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)


#Region "Export Selections"
    Partial Public Class ExportFields

        ''' <summary>
        ''' These are explicit backing fields for the twelve flags that have hand-written properties
        ''' below. They are the only flags the ForBizActions branch of GetFieldString reads, and
        ''' that branch reads these fields directly rather than through the properties.
        ''' </summary>
        Private _CompanyName As Boolean
        Private _FirstName As Boolean
        Private _LastName As Boolean
        Private _Address1 As Boolean
        Private _Address2 As Boolean
        Private _City As Boolean
        Private _State As Boolean
        Private _Zip As Boolean
        Private _MainPhone As Boolean
        Private _Fax As Boolean
        Private _EntityType As Boolean
        Private _EmailAddress As Boolean

        ' The export flags (one per column GetFieldList can add); all start False.
        Public Property ForBizActions As Boolean
        ''' <summary>
        ''' AccountManager and every flag after it are auto-implemented properties. The
        ''' ForBizActions branch of GetFieldString never reads any of them, so setting them affects
        ''' only the SQL column list.
        ''' </summary>
        Public Property AccountManager As Boolean
        Public Property AccountNum As Boolean
        Public Property Address3 As Boolean
        Public Property AltPhoneDesc As Boolean
        Public Property BillingContact As Boolean
        Public Property BillingManager As Boolean
        Public Property BirthDate As Boolean
        Public Property ClientSince As Boolean
        Public Property ContactType As Boolean
        Public Property Country As Boolean
        ''' <summary>
        ''' In the SQL branch each True flag from Custom1 to Custom5 costs one label lookup per
        ''' GetFieldString call, because its column alias is fetched at build time.
        ''' </summary>
        Public Property Custom1 As Boolean
        Public Property Custom2 As Boolean
        Public Property Custom3 As Boolean
        Public Property Custom4 As Boolean
        Public Property Custom5 As Boolean
        Public Property EDDNum As Boolean
        Public Property FEIN As Boolean
        Public Property FYEnding As Boolean
        Public Property FacebookPage As Boolean
        Public Property HomePhone As Boolean
        Public Property Industry As Boolean
        Public Property IntPhone As Boolean
        Public Property LinkedInPage As Boolean
        Public Property MobilePhone As Boolean
        Public Property Notes As Boolean
        Public Property Pager As Boolean
        Public Property PrintAs As Boolean
        Public Property ProductLine1 As Boolean
        Public Property ProductLine2 As Boolean
        Public Property ProductLine3 As Boolean
        Public Property Profession As Boolean
        Public Property Salutation As Boolean
        Public Property SocialSecNum As Boolean
        Public Property StateBoardNum As Boolean
        Public Property StateIDNum As Boolean
        Public Property TaxRegionID As Boolean
        Public Property Title As Boolean
        Public Property TwitterPage As Boolean
        Public Property WebAddress As Boolean
        Public Property WorkPhone As Boolean

        ''' <summary>
        ''' This is a plain pass-through to _CompanyName. The SQL branch reads the property and the
        ''' ForBizActions branch reads the field, so both branches see the same value.
        ''' </summary>
        Public Property CompanyName() As Boolean
            Get
                Return _CompanyName
            End Get
            Set(ByVal value As Boolean)
                _CompanyName = value
            End Set
        End Property

        ''' <summary>
        ''' Maps to 'firstname' for ForBizActions and to c.fldFirstName as [First Name] otherwise.
        ''' Every backing-field flag follows this pattern of one flag with two possible outputs.
        ''' </summary>
        Public Property FirstName() As Boolean
            Get
                Return _FirstName
            End Get
            Set(ByVal value As Boolean)
                _FirstName = value
            End Set
        End Property

        Public Property LastName() As Boolean
            Get
                Return _LastName
            End Get
            Set(ByVal value As Boolean)
                _LastName = value
            End Set
        End Property

        Public Property Address1() As Boolean
            Get
                Return _Address1
            End Get
            Set(ByVal value As Boolean)
                _Address1 = value
            End Set
        End Property

        ''' <summary>
        ''' Address1 and Address2 become 'addr1' and 'addr2', or c.fldAddressLine1 and
        ''' c.fldAddressLine2. Address3 has no ForBizActions counterpart and only appears in the SQL
        ''' list.
        ''' </summary>
        Public Property Address2() As Boolean
            Get
                Return _Address2
            End Get
            Set(ByVal value As Boolean)
                _Address2 = value
            End Set
        End Property

        Public Property City() As Boolean
            Get
                Return _City
            End Get
            Set(ByVal value As Boolean)
                _City = value
            End Set
        End Property

        ''' <summary>
        ''' In the SQL branch this flag selects s.StateName rather than a column of c, so the
        ''' enclosing query must define the s alias whenever it is True.
        ''' </summary>
        Public Property State() As Boolean
            Get
                Return _State
            End Get
            Set(ByVal value As Boolean)
                _State = value
            End Set
        End Property

        Public Property Zip() As Boolean
            Get
                Return _Zip
            End Get
            Set(ByVal value As Boolean)
                _Zip = value
            End Set
        End Property

        ''' <summary>
        ''' This is one flag, but in the SQL branch it adds two columns, [Main Phone] and [Main
        ''' Ext]. The ForBizActions branch emits only 'phone'.
        ''' </summary>
        Public Property MainPhone() As Boolean
            Get
                Return _MainPhone
            End Get
            Set(ByVal value As Boolean)
                _MainPhone = value
            End Set
        End Property

        ''' <summary>
        ''' Emitted as 'fax' for ForBizActions and as c.fldFaxPhone under the alias [Fax Phone]
        ''' otherwise.
        ''' </summary>
        Public Property Fax() As Boolean
            Get
                Return _Fax
            End Get
            Set(ByVal value As Boolean)
                _Fax = value
            End Set
        End Property

        ''' <summary>
        ''' The ForBizActions name is 'type'. The SQL branch pulls e.fldEntityTypeDesc from the e
        ''' alias rather than a column of c.
        ''' </summary>
        Public Property EntityType() As Boolean
            Get
                Return _EntityType
            End Get
            Set(ByVal value As Boolean)
                _EntityType = value
            End Set
        End Property

        ''' <summary>
        ''' Email comes first in the ForBizActions list but falls in the middle of the SQL list.
        ''' Each branch keeps its own fixed order, no matter which flags are set or in what order
        ''' they were set.
        ''' </summary>
        Public Property EmailAddress() As Boolean
            Get
                Return _EmailAddress
            End Get
            Set(ByVal value As Boolean)
                _EmailAddress = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the field list by testing each flag in a fixed sequence and appending its
        ''' fragment when the flag is True. The result depends only on the current flag values,
        ''' except that Custom column aliases are looked up again on every call.
        ''' </summary>
        Public Function GetFieldString() As String
            ' s starts empty, and each append adds ', ' first only when s already holds text, so
            ' the list never starts with a separator. When no flag read by the chosen branch is
            ' set, the method returns an empty string.
            Dim s As String = ""
            ' ForBizActions picks between two formats: bare lowercase names for twelve flags, or
            ' SQL select expressions for all flags. Flags that only the SQL branch knows are
            ' dropped when ForBizActions is True.
            If ForBizActions Then
                ' With EmailAddress and City set, this branch returns 'email, city'. With only Zip
                ' set it returns 'zip'.
                If _EmailAddress Then
                    If s <> "" Then s = s & ", "
                    s = s & "email"
                End If
                If _FirstName Then
                    If s <> "" Then s = s & ", "
                    s = s & "firstname"
                End If
                If _LastName Then
                    If s <> "" Then s = s & ", "
                    s = s & "lastname"
                End If
                If _EntityType Then
                    If s <> "" Then s = s & ", "
                    s = s & "type"
                End If
                If _CompanyName Then
                    If s <> "" Then s = s & ", "
                    s = s & "company"
                End If
                If _Address1 Then
                    If s <> "" Then s = s & ", "
                    s = s & "addr1"
                End If
                If _Address2 Then
                    If s <> "" Then s = s & ", "
                    s = s & "addr2"
                End If
                If _City Then
                    If s <> "" Then s = s & ", "
                    s = s & "city"
                End If
                If _State Then
                    If s <> "" Then s = s & ", "
                    s = s & "state"
                End If
                If _Zip Then
                    If s <> "" Then s = s & ", "
                    s = s & "zip"
                End If
                If _MainPhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "phone"
                End If
                If _Fax Then
                    If s <> "" Then s = s & ", "
                    s = s & "fax"
                End If
            Else
                ' In the SQL branch each fragment reads 'expression as alias', and aliases
                ' containing spaces are bracketed. For example, FirstName and Zip set gives
                ' 'c.fldFirstName as [First Name], c.fldZipCode as Zip'. The text has no FROM
                ' clause, so it only works inside a query that defines every alias it mentions.
                If CompanyName Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCompanyName as [Company Name]"
                End If
                ' PrintAs and Salutation are auto-implemented flags, so they appear in this branch
                ' alone.
                If PrintAs Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldPrintAs as [Print As]"
                End If
                If Salutation Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldSalutation as Salutation"
                End If
                If FirstName Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldFirstName as [First Name]"
                End If
                If LastName Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldLastName as [Last Name]"
                End If
                If Address1 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldAddressLine1 as [Address 1]"
                End If
                If Address2 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldAddressLine2 as [Address 2]"
                End If
                If Address3 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldAddressLine3 as [Address 3]"
                End If
                If City Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCity as City"
                End If
                If State Then
                    If s <> "" Then s = s & ", "
                    s = s & "s.StateName as State"
                End If
                If Zip Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldZipCode as Zip"
                End If
                If Country Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCountry as Country"
                End If
                If EmailAddress Then
                    If s <> "" Then s = s & ", "
                    s = s & "case when isnull(c.fldEmailAddress, '') <> '' then SUBSTRING(SUBSTRING(c.fldEmailAddress, CHARINDEX('#', c.fldEmailAddress) + 1, LEN(SUBSTRING(c.fldEmailAddress, CHARINDEX('#', c.fldEmailAddress) + 1, 255)) - 1), CHARINDEX(':', SUBSTRING(c.fldEmailAddress, CHARINDEX('#', c.fldEmailAddress) + 1, LEN(SUBSTRING(c.fldEmailAddress, CHARINDEX('#', c.fldEmailAddress) + 1, 255)) - 1)) + 1, 255) else '' end as [Email Address]"
                End If
                If TwitterPage Then
                    If s <> "" Then s = s & ", "
                    ' TwitterPage, FacebookPage, LinkedInPage and TaxRegionID read from ci, not c,
                    ' so enabling any of them requires ci in the enclosing query.
                    s = s & "ci.TwitterPageLink as TwitterPage"
                End If
                If FacebookPage Then
                    If s <> "" Then s = s & ", "
                    s = s & "ci.FacebookPageLink as FacebookPage"
                End If
                If LinkedInPage Then
                    If s <> "" Then s = s & ", "
                    s = s & "ci.LinkedInPageLink as LinkedInPage"
                End If
                If AccountNum Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldAccountNumber as [Account Number]"
                End If
                If MainPhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldMainPhone as [Main Phone]"
                    ' This is appended without the emptiness check because the phone column just
                    ' added guarantees s is non-empty. The extension therefore always follows it
                    ' after ', '.
                    s = s & ", c.fldMainExtension as [Main Ext]"
                End If
                If HomePhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldHomePhone as [Home Phone]"
                End If
                If WorkPhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldWorkPhone as [Work Phone]"
                    ' As with the main phone, the extension column comes right after [Work Phone],
                    ' so this one flag adds two columns.
                    s = s & ", c.fldWorkExtension as [Work Ext]"
                End If
                If MobilePhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldMobilePhone as [Mobile Phone]"
                End If
                If Pager Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldPager as Pager"
                End If
                If Fax Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldFaxPhone as [Fax Phone]"
                End If
                If AltPhoneDesc Then
                    If s <> "" Then s = s & ", "
                    ' AltPhoneDesc selects c.fldExtraPhone1 under the alias [Alt Phone].
                    s = s & "c.fldExtraPhone1 as [Alt Phone]"
                End If
                If IntPhone Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldIntPhone as International"
                End If
                If BillingContact Then
                    If s <> "" Then s = s & ", "
                    ' BillingContact, AccountManager and BillingManager come from the bc, am and
                    ' bm aliases. bc reuses the fldCompanyName column name under its own alias, so
                    ' the query must join that source separately from c.
                    s = s & "bc.fldCompanyName as BillingContact"
                End If
                If AccountManager Then
                    If s <> "" Then s = s & ", "
                    s = s & "am.FullName as AcctMgr"
                End If
                If BillingManager Then
                    If s <> "" Then s = s & ", "
                    s = s & "bm.FullName as BillMgr"
                End If
                If WebAddress Then
                    If s <> "" Then s = s & ", "
                    s = s & "case when isnull(c.fldWebAddress, '') <> '' then SUBSTRING(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1), CHARINDEX(':', SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1)) -4, 255) else '' end as [Web Address]"
                End If
                If BirthDate Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldDOB as DOB"
                End If
                If EDDNum Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldEDDNumber as EDDNumber"
                End If
                If FEIN Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldFEIN as FEIN"
                End If
                If SocialSecNum Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldSocialSecurityNum as SSN"
                End If
                If FYEnding Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldFYEnding as FYEnding"
                End If
                If Profession Then
                    If s <> "" Then s = s & ", "
                    ' Profession, ContactType, EntityType and Industry come from the p, t, e and i
                    ' aliases rather than from c.
                    s = s & "p.fldProfession as Profession"
                End If
                If ContactType Then
                    If s <> "" Then s = s & ", "
                    s = s & "t.fldContactType as ContactType"
                End If
                If EntityType Then
                    If s <> "" Then s = s & ", "
                    s = s & "e.fldEntityTypeDesc as [Entity Type]"
                End If
                If StateBoardNum Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldStateBoardNumber as StateBoardNumber"
                End If
                If StateIDNum Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldStateID as StateIDNum"
                End If
                If Title Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldTitle as Title"
                End If
                If Notes Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldNotes as Notes"
                End If
                If Industry Then
                    If s <> "" Then s = s & ", "
                    s = s & "i.fldIndustry as Industry"
                End If
                If ClientSince Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldClientSince as ClientSince"
                End If
                If ProductLine1 Then
                    If s <> "" Then s = s & ", "
                    ' Each product line has its own alias (p1, p2, p3) over the same
                    ' fldProductLine column name, so the query needs three separate joins to
                    ' supply them.
                    s = s & "p1.fldProductLine as ProductLine1"
                End If
                If ProductLine2 Then
                    If s <> "" Then s = s & ", "
                    s = s & "p2.fldProductLine as ProductLine2"
                End If
                If ProductLine3 Then
                    If s <> "" Then s = s & ", "
                    s = s & "p3.fldProductLine as ProductLine3"
                End If
                If Custom1 Then
                    If s <> "" Then s = s & ", "
                    ' The alias is read at call time. Utility.DLookup fetches fldCustom1Label from
                    ' tblMyCompanyInfo with an empty third argument. The result passes, together
                    ' with "Custom1", through Utility.ne and then Utility.Strip, and is wrapped in
                    ' square brackets.
                    s = s & "c.fldCustom1 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom1Label", "tblMyCompanyInfo", ""), "Custom1")) & "]"
                End If
                If Custom2 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCustom2 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom2Label", "tblMyCompanyInfo", ""), "Custom2")) & "]"
                End If
                If Custom3 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCustom3 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom3Label", "tblMyCompanyInfo", ""), "Custom3")) & "]"
                End If
                If Custom4 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCustom4 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom4Label", "tblMyCompanyInfo", ""), "Custom4")) & "]"
                End If
                If Custom5 Then
                    If s <> "" Then s = s & ", "
                    s = s & "c.fldCustom5 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom5Label", "tblMyCompanyInfo", ""), "Custom5")) & "]"
                End If
                If TaxRegionID Then
                    If s <> "" Then s = s & ", "
                    ' This is the last fragment in the SQL order, read from ci like the social
                    ' links.
                    s = s & "ci.TaxRegionID as TaxRegionID"
                End If
            End If
            ' s is returned as built. An empty string means that no flag read by the chosen branch
            ' was True.
            Return s
        End Function

    End Class

    Partial Public Class ExportFieldsAlt

        ''' <summary>
        ''' These are the backing fields for ExportFieldsAlt, one per flag, and they start False
        ''' like any Boolean field.
        ''' </summary>
        Private _ForBizActions As Boolean
        Private _Country As Boolean
        Private _Industry As Boolean
        Private _Notes As Boolean
        Private _FEIN As Boolean
        Private _Salutation As Boolean
        Private _CompanyName As Boolean
        Private _PrintAs As Boolean
        Private _FirstName As Boolean
        Private _LastName As Boolean
        Private _AccountNum As Boolean
        Private _Address1 As Boolean
        Private _Address2 As Boolean
        Private _Address3 As Boolean
        Private _City As Boolean
        Private _State As Boolean
        Private _Zip As Boolean
        Private _MainPhone As Boolean
        Private _HomePhone As Boolean
        Private _WorkPhone As Boolean
        Private _MobilePhone As Boolean
        Private _Pager As Boolean
        Private _Fax As Boolean
        Private _AltPhoneDesc As Boolean
        ''' <summary>
        ''' _AltPhone has its own property in this class, separate from _AltPhoneDesc. ExportFields
        ''' carries only AltPhoneDesc.
        ''' </summary>
        Private _AltPhone As Boolean
        Private _IntPhone As Boolean
        Private _BirthDate As Boolean
        Private _ClientSince As Boolean
        Private _ContactType As Boolean
        Private _EntityType As Boolean
        Private _Profession As Boolean
        Private _Custom1 As Boolean
        Private _Custom2 As Boolean
        Private _Custom3 As Boolean
        Private _Custom4 As Boolean
        Private _Custom5 As Boolean
        Private _BillingContact As Boolean
        Private _AccountManager As Boolean
        Private _BillingManager As Boolean
        Private _SocialSecNum As Boolean
        Private _EDDNum As Boolean
        Private _StateBoardNum As Boolean
        Private _StateIDNum As Boolean
        Private _FYEnding As Boolean
        Private _QBListID As Boolean
        Private _EmailAddress As Boolean
        Private _WebAddress As Boolean
        Private _Title As Boolean
        Private _ProductLine1 As Boolean
        Private _ProductLine2 As Boolean
        Private _ProductLine3 As Boolean
        Private _TwitterPage As Boolean
        Private _FacebookPage As Boolean
        Private _LinkedInPage As Boolean
        Private _TaxRegionID As Boolean

        ''' <summary>
        ''' This flag has the same name as the one that selects the output format in
        ''' ExportFields.GetFieldString. Here it is stored with plain pass-through accessors.
        ''' </summary>
        Public Property ForBizActions() As Boolean
            Get
                Return _ForBizActions
            End Get
            Set(ByVal value As Boolean)
                _ForBizActions = value
            End Set
        End Property

        ''' <summary>
        ''' Each accessor in this class only reads or writes its own backing field, with no checks
        ''' or side effects, so setting one flag never changes another.
        ''' </summary>
        Public Property Country() As Boolean
            Get
                Return _Country
            End Get
            Set(ByVal value As Boolean)
                _Country = value
            End Set
        End Property

        Public Property Industry() As Boolean
            Get
                Return _Industry
            End Get
            Set(ByVal value As Boolean)
                _Industry = value
            End Set
        End Property

        Public Property Notes() As Boolean
            Get
                Return _Notes
            End Get
            Set(ByVal value As Boolean)
                _Notes = value
            End Set
        End Property

        Public Property FEIN() As Boolean
            Get
                Return _FEIN
            End Get
            Set(ByVal value As Boolean)
                _FEIN = value
            End Set
        End Property

        Public Property Salutation() As Boolean
            Get
                Return _Salutation
            End Get
            Set(ByVal value As Boolean)
                _Salutation = value
            End Set
        End Property

        Public Property CompanyName() As Boolean
            Get
                Return _CompanyName
            End Get
            Set(ByVal value As Boolean)
                _CompanyName = value
            End Set
        End Property

        Public Property PrintAs() As Boolean
            Get
                Return _PrintAs
            End Get
            Set(ByVal value As Boolean)
                _PrintAs = value
            End Set
        End Property

        Public Property FirstName() As Boolean
            Get
                Return _FirstName
            End Get
            Set(ByVal value As Boolean)
                _FirstName = value
            End Set
        End Property

        Public Property LastName() As Boolean
            Get
                Return _LastName
            End Get
            Set(ByVal value As Boolean)
                _LastName = value
            End Set
        End Property

        Public Property AccountNum() As Boolean
            Get
                Return _AccountNum
            End Get
            Set(ByVal value As Boolean)
                _AccountNum = value
            End Set
        End Property

        Public Property Address1() As Boolean
            Get
                Return _Address1
            End Get
            Set(ByVal value As Boolean)
                _Address1 = value
            End Set
        End Property

        Public Property Address2() As Boolean
            Get
                Return _Address2
            End Get
            Set(ByVal value As Boolean)
                _Address2 = value
            End Set
        End Property

        Public Property Address3() As Boolean
            Get
                Return _Address3
            End Get
            Set(ByVal value As Boolean)
                _Address3 = value
            End Set
        End Property

        Public Property City() As Boolean
            Get
                Return _City
            End Get
            Set(ByVal value As Boolean)
                _City = value
            End Set
        End Property

        Public Property State() As Boolean
            Get
                Return _State
            End Get
            Set(ByVal value As Boolean)
                _State = value
            End Set
        End Property

        Public Property Zip() As Boolean
            Get
                Return _Zip
            End Get
            Set(ByVal value As Boolean)
                _Zip = value
            End Set
        End Property

        Public Property MainPhone() As Boolean
            Get
                Return _MainPhone
            End Get
            Set(ByVal value As Boolean)
                _MainPhone = value
            End Set
        End Property

        Public Property HomePhone() As Boolean
            Get
                Return _HomePhone
            End Get
            Set(ByVal value As Boolean)
                _HomePhone = value
            End Set
        End Property

        Public Property WorkPhone() As Boolean
            Get
                Return _WorkPhone
            End Get
            Set(ByVal value As Boolean)
                _WorkPhone = value
            End Set
        End Property

        Public Property MobilePhone() As Boolean
            Get
                Return _MobilePhone
            End Get
            Set(ByVal value As Boolean)
                _MobilePhone = value
            End Set
        End Property

        Public Property Pager() As Boolean
            Get
                Return _Pager
            End Get
            Set(ByVal value As Boolean)
                _Pager = value
            End Set
        End Property

        Public Property Fax() As Boolean
            Get
                Return _Fax
            End Get
            Set(ByVal value As Boolean)
                _Fax = value
            End Set
        End Property

        Public Property AltPhoneDesc() As Boolean
            Get
                Return _AltPhoneDesc
            End Get
            Set(ByVal value As Boolean)
                _AltPhoneDesc = value
            End Set
        End Property

        ''' <summary>
        ''' AltPhone is a separate flag from AltPhoneDesc, so setting one leaves the other
        ''' unchanged.
        ''' </summary>
        Public Property AltPhone() As Boolean
            Get
                Return _AltPhone
            End Get
            Set(ByVal value As Boolean)
                _AltPhone = value
            End Set
        End Property

        Public Property IntPhone() As Boolean
            Get
                Return _IntPhone
            End Get
            Set(ByVal value As Boolean)
                _IntPhone = value
            End Set
        End Property

        Public Property BirthDate() As Boolean
            Get
                Return _BirthDate
            End Get
            Set(ByVal value As Boolean)
                _BirthDate = value
            End Set
        End Property

        Public Property ClientSince() As Boolean
            Get
                Return _ClientSince
            End Get
            Set(ByVal value As Boolean)
                _ClientSince = value
            End Set
        End Property

        Public Property ContactType() As Boolean
            Get
                Return _ContactType
            End Get
            Set(ByVal value As Boolean)
                _ContactType = value
            End Set
        End Property

        Public Property EntityType() As Boolean
            Get
                Return _EntityType
            End Get
            Set(ByVal value As Boolean)
                _EntityType = value
            End Set
        End Property

        Public Property Profession() As Boolean
            Get
                Return _Profession
            End Get
            Set(ByVal value As Boolean)
                _Profession = value
            End Set
        End Property

        ''' <summary>
        ''' Custom1 to Custom5 are five independent flags, matching the five Custom flags in
        ''' ExportFields.
        ''' </summary>
        Public Property Custom1() As Boolean
            Get
                Return _Custom1
            End Get
            Set(ByVal value As Boolean)
                _Custom1 = value
            End Set
        End Property

        Public Property Custom2() As Boolean
            Get
                Return _Custom2
            End Get
            Set(ByVal value As Boolean)
                _Custom2 = value
            End Set
        End Property

        Public Property Custom3() As Boolean
            Get
                Return _Custom3
            End Get
            Set(ByVal value As Boolean)
                _Custom3 = value
            End Set
        End Property

        Public Property Custom4() As Boolean
            Get
                Return _Custom4
            End Get
            Set(ByVal value As Boolean)
                _Custom4 = value
            End Set
        End Property

        Public Property Custom5() As Boolean
            Get
                Return _Custom5
            End Get
            Set(ByVal value As Boolean)
                _Custom5 = value
            End Set
        End Property

        Public Property BillingContact() As Boolean
            Get
                Return _BillingContact
            End Get
            Set(ByVal value As Boolean)
                _BillingContact = value
            End Set
        End Property

        Public Property AccountManager() As Boolean
            Get
                Return _AccountManager
            End Get
            Set(ByVal value As Boolean)
                _AccountManager = value
            End Set
        End Property

        Public Property BillingManager() As Boolean
            Get
                Return _BillingManager
            End Get
            Set(ByVal value As Boolean)
                _BillingManager = value
            End Set
        End Property

        Public Property SocialSecNum() As Boolean
            Get
                Return _SocialSecNum
            End Get
            Set(ByVal value As Boolean)
                _SocialSecNum = value
            End Set
        End Property

        Public Property EDDNum() As Boolean
            Get
                Return _EDDNum
            End Get
            Set(ByVal value As Boolean)
                _EDDNum = value
            End Set
        End Property

        Public Property StateBoardNum() As Boolean
            Get
                Return _StateBoardNum
            End Get
            Set(ByVal value As Boolean)
                _StateBoardNum = value
            End Set
        End Property

        Public Property StateIDNum() As Boolean
            Get
                Return _StateIDNum
            End Get
            Set(ByVal value As Boolean)
                _StateIDNum = value
            End Set
        End Property

        Public Property FYEnding() As Boolean
            Get
                Return _FYEnding
            End Get
            Set(ByVal value As Boolean)
                _FYEnding = value
            End Set
        End Property

        Public Property EmailAddress() As Boolean
            Get
                Return _EmailAddress
            End Get
            Set(ByVal value As Boolean)
                _EmailAddress = value
            End Set
        End Property

        Public Property WebAddress() As Boolean
            Get
                Return _WebAddress
            End Get
            Set(ByVal value As Boolean)
                _WebAddress = value
            End Set
        End Property

        Public Property Title() As Boolean
            Get
                Return _Title
            End Get
            Set(ByVal value As Boolean)
                _Title = value
            End Set
        End Property

        Public Property ProductLine1() As Boolean
            Get
                Return _ProductLine1
            End Get
            Set(ByVal value As Boolean)
                _ProductLine1 = value
            End Set
        End Property

        Public Property ProductLine2() As Boolean
            Get
                Return _ProductLine2
            End Get
            Set(ByVal value As Boolean)
                _ProductLine2 = value
            End Set
        End Property

        Public Property ProductLine3() As Boolean
            Get
                Return _ProductLine3
            End Get
            Set(ByVal value As Boolean)
                _ProductLine3 = value
            End Set
        End Property

        Public Property TwitterPage() As Boolean
            Get
                Return _TwitterPage
            End Get
            Set(ByVal value As Boolean)
                _TwitterPage = value
            End Set
        End Property

        Public Property FacebookPage() As Boolean
            Get
                Return _FacebookPage
            End Get
            Set(ByVal value As Boolean)
                _FacebookPage = value
            End Set
        End Property

        Public Property LinkedInPage() As Boolean
            Get
                Return _LinkedInPage
            End Get
            Set(ByVal value As Boolean)
                _LinkedInPage = value
            End Set
        End Property

        ''' <summary>
        ''' TaxRegionID is the last flag. Like every other backing field here, it stays False until
        ''' set.
        ''' </summary>
        Public Property TaxRegionID() As Boolean
            Get
                Return _TaxRegionID
            End Get
            Set(ByVal value As Boolean)
                _TaxRegionID = value
            End Set
        End Property


    End Class
#End Region

End Class
