' Builds the text of a SQL SELECT that exports alternate-contact rows. ToString puts a fixed FROM
' clause of LEFT JOINs, rooted at tblAltContacts, after the column list that GetFieldList builds
' from Boolean flags on the instance. The ForBizActions flag picks one of two layouts. One is a
' short list with lowercase aliases, led by a ROW_NUMBER column. The other is a longer list with
' bracketed, spaced headers that always begins with the contact and alternate-contact IDs. The
' ExportFieldsDependent part holds Boolean fields exposed through plain get/set properties.
Imports System.Data.SqlClient

Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)

    Partial Public Class ExportFieldsAlt

        ''' <summary>
        ''' Returns the whole query, so the object can be handed anywhere a SQL string is expected.
        ''' The optional row-number prefix, then GetFieldList's columns, are dropped into the {0}
        ''' slot before FROM.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim flds As String = ""
            ' Only in the ForBizActions layout. Rows are numbered 1, 2, 3… in order of
            ' c.fldContactID. The trailing comma and space let GetFieldList's first column follow
            ' directly.
            If Me.ForBizActions Then flds = "ROW_NUMBER() OVER (ORDER BY c.fldContactID) rownum, "
            flds = flds & Me.GetFieldList
            ' Every join is LEFT, so each tblAltContacts row stays in the result even when a
            ' lookup has no match; those columns come back NULL. The aliases here (ac, c, ci, p,
            ' i, s, t, e, p1–p3, bc, am, bm) are the ones GetFieldList's expressions name, so
            ' renaming one means editing both methods. tblContacts is joined twice (c and bc) and
            ' tblEmployees twice (am and bm), each under its own alias. The states subquery
            ' renames [State/Province] to StateName for use as s.StateName. The text ends with a
            ' space, so anything appended, such as a WHERE clause, would not run into the last
            ' join.
            Return String.Format("SELECT {0} FROM tblAltContacts ac LEFT JOIN tblContacts c on ac.fldContactID = c.fldContactID LEFT JOIN ContactInformation ci On c.fldContactID = ci.ContactID LEFT JOIN valtblProfessions p ON ac.ProfessionID = p.fldProfessionID LEFT JOIN valtblIndustry i ON c.fldIndustryID = i.fldIndustryID LEFT JOIN (SELECT StateID, [State/Province] as StateName FROM valtblStates) s ON c.fldState = s.StateID LEFT JOIN valtblContactTypes t ON c.fldContactTypeID = t.fldContactTypeID LEFT JOIN valtblEntityTypes e ON c.fldEntityTypeID = e.fldEntityTypeID LEFT JOIN valtblProductLines p1 ON c.fldProductLine1ID = p1.fldProductLineID LEFT JOIN valtblProductLines p2 ON c.fldProductLine1ID = p2.fldProductLineID LEFT JOIN valtblProductLines p3 ON c.fldProductLine1ID = p3.fldProductLineID LEFT JOIN tblContacts bc ON c.fldBillingContactID = bc.fldContactID LEFT JOIN tblEmployees am ON c.fldAssignedEmpID = am.fldEmployeeID LEFT JOIN tblEmployees bm ON c.fldBillingManagerID = bm.fldEmployeeID ", flds)
        End Function

        ''' <summary>
        ''' Walks the flags in a fixed sequence. The order of the If blocks is the column order of
        ''' the export, so moving a block moves that column. Each block adds ", " only when
        ''' something is already in the list.
        ''' </summary>
        Private Function GetFieldList() As String
            ' flds starts as Nothing. Visual Basic's string = and <> treat Nothing as equal to "",
            ' so the first chosen column gets no leading comma.
            Dim flds As String
            If Me.ForBizActions Then
                ' Short layout: same email extraction as the long one, but aliased plain email.
                If Me.EmailAddress Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "case when isnull(ac.fldEmailAddress, '') <> '' then SUBSTRING(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, LEN(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, 255)) - 1), CHARINDEX(':', SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, LEN(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, 255)) - 1)) + 1, 255) else '' end as email"
                End If
                If Me.FirstName Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldFirstName as firstname"
                End If
                If Me.LastName Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldLastName as lastname"
                End If
                If Me.EntityType Then
                    If flds <> "" Then flds = flds & ", "
                    ' Entity type comes from the e lookup joined on the main contact, aliased type
                    ' in this layout.
                    flds = flds & "e.fldEntityTypeDesc as type"
                End If
                If Me.CompanyName Then
                    If flds <> "" Then flds = flds & ", "
                    ' Company name is read from the main contact row c, not from the alternate
                    ' contact.
                    flds = flds & "c.fldCompanyName as company"
                End If
                If Me.Address1 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAddressLine1 as addr1"
                End If
                If Me.Address2 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAddressLine2 as addr2"
                End If
                If Me.City Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCity as city"
                End If
                If Me.State Then
                    If flds <> "" Then flds = flds & ", "
                    ' s is joined on the main contact's c.fldState, so the state shown is the main
                    ' contact's, while city and zip come from ac.
                    flds = flds & "s.StateName as state"
                End If
                If Me.Zip Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldZip as zip"
                End If
                If Me.MainPhone Then
                    If flds <> "" Then flds = flds & ", "
                    ' The phone here is the main contact's c.fldMainPhone. Unlike the long layout,
                    ' no extension column is added.
                    flds = flds & "c.fldMainPhone as phone"
                End If
                If Me.Fax Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldFax as fax"
                End If
            Else
                ' The long layout always begins with three fixed columns, including a constant 1
                ' in [Contact Type] on every row. Because flds is never empty after this line,
                ' every guard below adds a comma.
                flds = "ac.fldContactID, 1 as [Contact Type], ac.fldAltContactID as [AltOrDeptID]"
                If Me.CompanyName Then
                    If flds <> "" Then flds = flds & ", "
                    ' Square-bracket aliases let headers contain spaces, such as [Company Name].
                    flds = flds & "c.fldCompanyName as [Company Name]"
                End If
                If Me.PrintAs Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldPrintAs as [Print As]"
                End If
                If Me.Salutation Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAltSalutation as Salutation"
                End If
                If Me.FirstName Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldFirstName as [First Name]"
                End If
                If Me.LastName Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldLastName as [Last Name]"
                End If
                If Me.Address1 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAddressLine1 as [Address 1]"
                End If
                If Me.Address2 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAddressLine2 as [Address 2]"
                End If
                If Me.Address3 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAddressLine3 as [Address 3]"
                End If
                If Me.City Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCity as City"
                End If
                If Me.State Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "s.StateName as State"
                End If
                If Me.Zip Then
                    If flds <> "" Then flds = flds & ", "
                    ' The leading space adds nothing but whitespace to the SQL.
                    flds = flds & " ac.fldZip as Zip"
                End If
                If Me.Country Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldCountry as Country"
                End If
                If Me.EmailAddress Then
                    If flds <> "" Then flds = flds & ", "
                    ' Same extraction as the short layout: the text between the first '#' and the
                    ' last character, taken after its first ':'. The header here is [Email
                    ' Address].
                    flds = flds & "case when isnull(ac.fldEmailAddress, '') <> '' then SUBSTRING(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, LEN(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, 255)) - 1), CHARINDEX(':', SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, LEN(SUBSTRING(ac.fldEmailAddress, CHARINDEX('#', ac.fldEmailAddress) + 1, 255)) - 1)) + 1, 255) else '' end as [Email Address]"
                End If
                If Me.TwitterPage Then
                    If flds <> "" Then flds = flds & ", "
                    ' ci is joined on c.fldContactID, so the social links belong to the main
                    ' contact. They are NULL when no ContactInformation row exists.
                    flds = flds & "ci.TwitterPageLink as TwitterPage"
                End If
                If Me.FacebookPage Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ci.FacebookPageLink as FacebookPage"
                End If
                If Me.LinkedInPage Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ci.LinkedInPageLink as LinkedInPage"
                End If
                If Me.AccountNum Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldAccountNumber as [Account Number]"
                End If
                If Me.MainPhone Then
                    If flds <> "" Then flds = flds & ", "
                    ' Main Phone brings a second column with it, so this flag adds two columns.
                    flds = flds & "c.fldMainPhone as [Main Phone]"
                    flds = flds & ", c.fldMainExtension as [Main Ext]"
                End If
                If Me.HomePhone Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldHomePhone as [Home Phone]"
                End If
                If Me.WorkPhone Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldWorkPhone as [Work Phone]"
                    ' Work Phone, like Main Phone, adds a paired extension column.
                    flds = flds & ", ac.fldWorkExt as [Work Ext]"
                End If
                If Me.MobilePhone Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldMobile as [Mobile Phone]"
                End If
                If Me.Pager Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldPager as Pager"
                End If
                If Me.Fax Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldFax as [Fax Phone]"
                End If
                If Me.AltPhoneDesc Then
                    If flds <> "" Then flds = flds & ", "
                    ' Extra Phone and International are constant empty strings, so the column
                    ' headers appear but every row is blank.
                    flds = flds & "'' as [Extra Phone]"
                End If
                If Me.IntPhone Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "'' as International"
                End If
                If Me.BillingContact Then
                    If flds <> "" Then flds = flds & ", "
                    ' bc is tblContacts joined a second time on c.fldBillingContactID, so this is
                    ' the billing contact's company name.
                    flds = flds & "bc.fldCompanyName as BillingContact"
                End If
                If Me.AccountManager Then
                    If flds <> "" Then flds = flds & ", "
                    ' am and bm are two joins of tblEmployees, on the assigned employee and the
                    ' billing manager, each giving FullName.
                    flds = flds & "am.FullName as AcctMgr"
                End If
                If Me.BillingManager Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "bm.FullName as BillMgr"
                End If
                If Me.WebAddress Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "case when isnull(c.fldWebAddress, '') <> '' then SUBSTRING(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1), CHARINDEX(':', SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, LEN(SUBSTRING(c.fldWebAddress, CHARINDEX('#', c.fldWebAddress) + 1, 255)) - 1)) -4, 255) else '' end as [Web Address]"
                End If
                If Me.BirthDate Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldAltContactDOB as DOB"
                End If
                If Me.EDDNum Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldEDDNumber as EDDNumber"
                End If
                If Me.FEIN Then
                    If flds <> "" Then flds = flds & ", "
                    ' FEIN and SSN are also blank constant columns; isnull('', '') simply
                    ' evaluates to ''.
                    flds = flds & "'' as FEIN"
                End If
                If Me.SocialSecNum Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "isnull('', '') as SSN"
                End If
                If Me.FYEnding Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldFYEnding as FYEnding"
                End If
                If Me.Profession Then
                    If flds <> "" Then flds = flds & ", "
                    ' p is joined on the alternate contact's ac.ProfessionID, unlike most lookups,
                    ' which hang off c.
                    flds = flds & "p.fldProfession as Profession"
                End If
                If Me.ContactType Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "t.fldContactType as ContactType"
                End If
                If Me.EntityType Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "e.fldEntityTypeDesc as [Entity Type]"
                End If
                If Me.StateBoardNum Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldStateBoardNumber as StateBoardNumber"
                End If
                If Me.StateIDNum Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldStateID as StateIDNum"
                End If
                If Me.Title Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldTitle as Title"
                End If
                If Me.Notes Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldNotes as Notes"
                End If
                If Me.Industry Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "i.fldIndustry as Industry"
                End If
                If Me.ClientSince Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "c.fldClientSince as ClientSince"
                End If
                If Me.ProductLine1 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "p1.fldProductLine as ProductLine1"
                End If
                If Me.ProductLine2 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "p2.fldProductLine as ProductLine2"
                End If
                If Me.ProductLine3 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "p3.fldProductLine as ProductLine3"
                End If
                If Me.Custom1 Then
                    If flds <> "" Then flds = flds & ", "
                    ' The header for each custom column is built per call from the fldCustom1Label
                    ' value in tblMyCompanyInfo, passed through Utility helpers with "Custom1" as
                    ' the other argument, then wrapped in brackets. Each selected custom flag
                    ' makes its own lookup call.
                    flds = flds & "ac.fldCustom1 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom1Label", "tblMyCompanyInfo", ""), "Custom1")) & "]"
                End If
                If Me.Custom2 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCustom2 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom2Label", "tblMyCompanyInfo", ""), "Custom2")) & "]"
                End If
                If Me.Custom3 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCustom3 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom3Label", "tblMyCompanyInfo", ""), "Custom3")) & "]"
                End If
                If Me.Custom4 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCustom4 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom4Label", "tblMyCompanyInfo", ""), "Custom4")) & "]"
                End If
                If Me.Custom5 Then
                    If flds <> "" Then flds = flds & ", "
                    flds = flds & "ac.fldCustom5 as [" & Utility.Strip(Utility.ne(Utility.DLookup("fldCustom5Label", "tblMyCompanyInfo", ""), "Custom5")) & "]"
                End If
                If Me.TaxRegionID Then
                    If flds <> "" Then flds = flds & ", "
                    ' TaxRegionID is read from ci, the main contact's ContactInformation row.
                    flds = flds & "ci.TaxRegionID as TaxRegionID"
                End If
            End If
            ' Returns the comma-joined column list with no trailing comma, ready for ToString's
            ' {0} slot.
            Return flds
        End Function

    End Class

    Partial Public Class ExportFieldsDependent
        ''' <summary>
        ''' Each field is plain storage for a Boolean property. Like any Boolean field, each starts
        ''' as False, so every flag is off until set.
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
        ''' The getter returns the field, and the setter overwrites it with no checks or change
        ''' notification. The properties that follow use the same pattern, each with its own field.
        ''' </summary>
        Public Property ForBizActions As Boolean
            Get
                Return _ForBizActions
            End Get
            Set(value As Boolean)
                _ForBizActions = value
            End Set
        End Property

        Public Property Country As Boolean
            Get
                Return _Country
            End Get
            Set(value As Boolean)
                _Country = value
            End Set
        End Property

        Public Property Industry As Boolean
            Get
                Return _Industry
            End Get
            Set(value As Boolean)
                _Industry = value
            End Set
        End Property

        Public Property Notes As Boolean
            Get
                Return _Notes
            End Get
            Set(value As Boolean)
                _Notes = value
            End Set
        End Property

        Public Property FEIN As Boolean
            Get
                Return _FEIN
            End Get
            Set(value As Boolean)
                _FEIN = value
            End Set
        End Property

        Public Property Salutation As Boolean
            Get
                Return _Salutation
            End Get
            Set(value As Boolean)
                _Salutation = value
            End Set
        End Property

        Public Property CompanyName As Boolean
            Get
                Return _CompanyName
            End Get
            Set(value As Boolean)
                _CompanyName = value
            End Set
        End Property

        Public Property PrintAs As Boolean
            Get
                Return _PrintAs
            End Get
            Set(value As Boolean)
                _PrintAs = value
            End Set
        End Property

        Public Property FirstName As Boolean
            Get
                Return _FirstName
            End Get
            Set(value As Boolean)
                _FirstName = value
            End Set
        End Property

        Public Property LastName As Boolean
            Get
                Return _LastName
            End Get
            Set(value As Boolean)
                _LastName = value
            End Set
        End Property

        Public Property AccountNum As Boolean
            Get
                Return _AccountNum
            End Get
            Set(value As Boolean)
                _AccountNum = value
            End Set
        End Property

        Public Property Address1 As Boolean
            Get
                Return _Address1
            End Get
            Set(value As Boolean)
                _Address1 = value
            End Set
        End Property

        Public Property Address2 As Boolean
            Get
                Return _Address2
            End Get
            Set(value As Boolean)
                _Address2 = value
            End Set
        End Property

        Public Property Address3 As Boolean
            Get
                Return _Address3
            End Get
            Set(value As Boolean)
                _Address3 = value
            End Set
        End Property

        Public Property City As Boolean
            Get
                Return _City
            End Get
            Set(value As Boolean)
                _City = value
            End Set
        End Property
    End Class

End Class
