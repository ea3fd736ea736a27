''' <summary>
''' Presents one contact's primary record, its alternate contacts and its dependants as a single
''' flat, sortable list of MoreContacts, and writes edits, deletions and type changes back through
''' ContactManager. The constructor loads one ContactManager by contact ID, copies each source
''' record into a MoreContacts tagged with ContactTypeID 1, 2 or 3, then sorts with the nested
''' comparer chosen by the Order value. Save, Delete and SwitchContactType each load a fresh
''' ContactManager from the item's ContactID and use ContactTypeID together with ID to find the
''' matching source record, so callers must keep those fields as loaded. Dispose disposes the items
''' held in the list.
''' </summary>
Public Class MoreContactsManager
    Inherits List(Of MoreContacts)
    Implements IDisposable
    Implements IManagerObject(Of MoreContacts)

#Region " Nested Classes - Sorting"

    ''' <summary>
    ''' Sorts by SortOrder from highest to lowest, with Nothing entries first. Example: x with
    ''' SortOrder 5 and y with 2 gives 2.CompareTo(5), a negative result, so the 5 sorts ahead of
    ''' the 2. Primary contacts all get SortOrder 0 from the constructor, so they land after any
    ''' item with a positive SortOrder and before any with a negative one.
    ''' </summary>
    Public Class OrderByNumber
        Implements System.Collections.Generic.IComparer(Of MoreContacts)

        Public Function Compare(ByVal x As MoreContacts, ByVal y As MoreContacts) As Integer Implements System.Collections.Generic.IComparer(Of MoreContacts).Compare

            '// We will use an aribtrary comparision of the # entered by user
            '// although this entry is free-form?

            If x Is Nothing And y Is Nothing Then
                ' Two Nothing entries compare equal, which List.Sort needs so that an item
                ' compared with itself returns 0.
                Return 0
            End If

            ' A Nothing x returns -1 and a Nothing y returns 1, the mirror results that keep
            ' Nothing items together at the front.
            If x Is Nothing Then
                Return -1
            End If

            If y Is Nothing Then
                Return 1
            End If

            '// order in reverse value
            Return y.SortOrder.CompareTo(x.SortOrder)
        End Function
    End Class

    ''' <summary>
    ''' Ascending, case-insensitive order by last name, using first name only to break a tie.
    ''' Example: "smith, Ann" against "Smith, Bob" tie on "smith", so "ann" against "bob" decides
    ''' and Ann comes first; "Adams, Zoe" would precede both because last name is checked first.
    ''' </summary>
    Public Class OrderByLastName
        Implements System.Collections.Generic.IComparer(Of MoreContacts)

        Public Function Compare(ByVal x As MoreContacts, ByVal y As MoreContacts) As Integer Implements System.Collections.Generic.IComparer(Of MoreContacts).Compare

            Dim fname1 As String = x.FirstName
            Dim fname2 As String = y.FirstName
            Dim lname1 As String = x.LastName
            Dim lname2 As String = y.LastName

            ' ToLower on both sides makes "SMITH" equal "smith"; the lowered strings are then
            ' ordered by String.CompareTo, which follows the current culture's rules.
            If lname1.ToLower() = lname2.ToLower() Then
                'return the compare first name
                Return fname1.ToLower().CompareTo(fname2.ToLower())
            End If

            'return the compare last name
            Return lname1.ToLower().CompareTo(lname2.ToLower())
        End Function
    End Class

    ''' <summary>
    ''' Sorts by first name from Z toward A, since y is compared with x, using String.CompareTo,
    ''' which is case- and culture-sensitive. Example: x "Ann" and y "Bob" give
    ''' "Bob".CompareTo("Ann"), a positive result, so Bob is placed first.
    ''' </summary>
    Public Class OrderByFirstName
        Implements System.Collections.Generic.IComparer(Of MoreContacts)

        Public Function Compare(ByVal x As MoreContacts, ByVal y As MoreContacts) As Integer Implements System.Collections.Generic.IComparer(Of MoreContacts).Compare

            If x Is Nothing And y Is Nothing Then
                Return 0
            End If

            ' A Nothing x returns 1 here, the opposite of OrderByNumber, so under this comparer
            ' Nothing items collect at the end.
            If x Is Nothing Then
                Return 1
            End If

            If y Is Nothing Then
                Return -1
            End If

            '// reverse value sort
            Return y.FirstName.CompareTo(x.FirstName)
        End Function
    End Class

    ''' <summary>
    ''' Groups by ContactTypeID in ascending order, so with the constructor's tagging primary
    ''' contacts (1) precede alternate contacts (2), which precede dependants (3). Within one type,
    ''' items follow the same case-insensitive last-name-then-first-name order as OrderByLastName.
    ''' </summary>
    Public Class OrderByContactType
        Implements System.Collections.Generic.IComparer(Of MoreContacts)

        Public Function Compare(ByVal x As MoreContacts, ByVal y As MoreContacts) As Integer Implements System.Collections.Generic.IComparer(Of MoreContacts).Compare

            Dim Type1 As Integer = x.ContactTypeID
            Dim Type2 As Integer = y.ContactTypeID
            Dim ID1 As Integer = x.ID
            Dim ID2 As Integer = y.ID

            ' Names matter only when both type IDs match; e.g. a dependant named Adams (type 3)
            ' still sorts after a primary contact named Young (type 1), because
            ' Type1.CompareTo(Type2) decides first.
            If Type1 = Type2 Then
                Dim fname1 As String = x.FirstName
                Dim fname2 As String = y.FirstName
                Dim lname1 As String = x.LastName
                Dim lname2 As String = y.LastName

                If lname1.ToLower() = lname2.ToLower() Then
                    'return the compare first name
                    Return fname1.ToLower().CompareTo(fname2.ToLower())
                End If

                'return the compare last name
                Return lname1.ToLower().CompareTo(lname2.ToLower())
            End If

            '// reverse value sort
            Return Type1.CompareTo(Type2)

        End Function
    End Class

#End Region

#Region " Properties & Enums & Instance "

    ''' <summary>
    ''' A new data context is built for every manager instance, including the scratch manager that
    ''' SwitchContactType creates.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))

#End Region

#Region " Constructors "

    ''' <summary>
    ''' The constructor receives this as a plain Integer whose default 0 equals ContactTypes, so
    ''' leaving out the sort argument sorts by contact type. A value outside 0 to 4 matches no case
    ''' and keeps the load order.
    ''' </summary>
    Public Enum Order
        ContactTypes
        LastName
        FirstName
        Number
        None
    End Enum

    ''' <summary>
    ''' Flattens one contact and its related records into this list. Items are added as alternate
    ''' contacts first, then dependants, then the contact itself, and that order is what remains
    ''' when Order.None or an unlisted value is passed. If ContactManager finds no contact, the list
    ''' stays empty and no sort runs.
    ''' </summary>
    Public Sub New(ContactID As Integer, CompanyID As Integer, Optional sortOrder As Integer = 0)

        ' CompanyID is passed to ContactManager and also stamped onto every item; Delete, Save and
        ' SwitchContactType reload with -1 in its place.
        Dim cm As New ContactManager(ContactID, ContactManager.ID_Type.ContactID, CompanyID)

        If cm IsNot Nothing Then
            If cm.Count > 0 Then

                ' Alternate contacts and dependants come only from the first contact returned,
                ' while the cm.ForEach further down adds an item for every contact ContactManager
                ' returned.
                Dim primary As Contact = cm(0)
                primary.AltContacts.ForEach(
                    Sub(ac As AltContact)
                        ' Each alternate contact becomes an item with ContactTypeID 2 and ID set
                        ' to its AltContactID, the exact pair Save, Delete and SwitchContactType
                        ' later search AltContacts with.
                        Dim mc As New MoreContacts
                        mc.ID = ac.AltContactID
                        mc.Address1 = ac.AddressLine1
                        mc.Address2 = ac.AddressLine2
                        mc.Address3 = ac.AddressLine3
                        mc.City = ac.City
                        mc.CompanyID = CompanyID
                        mc.ContactID = ac.ContactID
                        mc.ContactTypeID = 2
                        mc.Country = ac.Country
                        mc.CreatedBy = ac.CreatedBy
                        mc.CreatedDate = ac.CreatedDate
                        mc.Custom1 = ac.Custom1
                        mc.Custom2 = ac.Custom2
                        mc.Custom3 = ac.Custom3
                        mc.Custom4 = ac.Custom4
                        mc.Custom5 = ac.Custom5
                        mc.DOB = ac.DateOfBirth
                        mc.Email = ac.EmailAddress
                        mc.Fax = ac.Fax
                        mc.FirstName = ac.FirstName
                        ' FullName is the first name, followed by a space and the last name only
                        ' when nz turns the last name into a non-empty string. Example: "Ann" and
                        ' "Lee" give "Ann Lee", while "Ann" with a Nothing or empty last name
                        ' gives "Ann" with no trailing space.
                        mc.FullName = ac.FirstName & If(nz(ac.LastName, "") <> "", " " & ac.LastName, "")
                        mc.HomePhone = ac.HomePhone
                        mc.IncludeInFormLetters = ac.IncludeInFormLetters
                        mc.LastName = ac.LastName
                        mc.Location = ac.Location
                        mc.MobilePhone = ac.Mobile
                        mc.ModifiedBy = ac.ModifiedBy
                        mc.ModifiedDate = ac.ModifiedDate
                        mc.Notes = ac.Notes
                        mc.Pager = ac.Pager
                        ' Alternate contacts hold their own Profession text, so no lookup is made
                        ' here, unlike the dependant and contact branches below.
                        mc.Profession = ac.Profession
                        mc.ProfessionID = ac.ProfessionID
                        mc.Salutation = ac.Salutation
                        mc.SortOrder = ac.SortOrder
                        mc.StateID = ac.StateID
                        mc.Title = ac.Title
                        mc.WorkExt = ac.WorkExt
                        mc.WorkPhone = ac.WorkPhone
                        mc.Zip = ac.Zip
                        mc.SyncToLacerte = ac.SyncToLacerte
                        mc.HasChanged = ac.HasChanged
                        ' The lambda runs synchronously inside ForEach and appends to this
                        ' manager's own list, so every item is in place before the sort at the
                        ' end.
                        Me.Add(mc)
                    End Sub)

                primary.Dependants.ForEach(
                    Sub(cd As ContactDependant)
                        ' Dependants become items with ContactTypeID 3 and ID set to FamilyInfoID,
                        ' the key the write-back methods match against Dependants.
                        Dim mc As New MoreContacts
                        mc.ID = cd.FamilyInfoID
                        mc.Address1 = cd.AddressLine1
                        mc.Address2 = cd.AddressLine2
                        mc.Address3 = cd.AddressLine3
                        mc.City = cd.City
                        mc.CompanyID = CompanyID
                        mc.ContactID = cd.ContactID
                        mc.ContactTypeID = 3
                        mc.Country = cd.Country
                        mc.CreatedBy = cd.CreatedBy
                        mc.CreatedDate = cd.CreatedDate
                        mc.Custom1 = cd.Custom1
                        mc.Custom2 = cd.Custom2
                        mc.Custom3 = cd.Custom3
                        mc.Custom4 = cd.Custom4
                        mc.Custom5 = cd.Custom5
                        mc.DOB = cd.BirthDate
                        mc.Email = cd.Email
                        mc.Fax = cd.FaxNumber
                        mc.FirstName = cd.FirstName
                        mc.FullName = cd.FirstName & If(nz(cd.LastName, "") <> "", " " & cd.LastName, "")
                        mc.HomePhone = cd.HomePhone
                        mc.IncludeInFormLetters = cd.IncludeInFormLetters
                        mc.LastName = cd.LastName
                        ' Dependants get an empty Location and Title here, and Save does not write
                        ' either field back for this type.
                        mc.Location = ""
                        mc.MobilePhone = cd.MobileNumber
                        mc.ModifiedBy = cd.ModifiedBy
                        mc.ModifiedDate = cd.ModifiedDate
                        mc.Notes = cd.Notes
                        mc.Pager = cd.PagerNumber
                        ' Profession text comes from DLookup on the professions table, with the
                        ' numeric ProfessionID concatenated into the criteria; nz maps a missing
                        ' match to an empty string. One DLookup call runs per dependant and per
                        ' contact, so load time grows with the number of records.
                        mc.Profession = nz(DLookup("fldProfession", "valTblProfessions", "fldProfessionID = " & cd.ProfessionID), "")
                        mc.ProfessionID = cd.ProfessionID
                        ' RelationshipTypeID is carried only for dependants; Save reads it to
                        ' decide the stored sync flag, with 9 forcing it on.
                        mc.RelationshipTypeID = cd.RelationshipTypeID
                        mc.Salutation = cd.Salutation
                        mc.SortOrder = cd.SortOrder
                        mc.SSN = cd.SSN
                        mc.StateID = cd.State
                        mc.Title = ""
                        mc.WorkExt = cd.WorkPhoneExt
                        mc.WorkPhone = cd.WorkPhone
                        mc.Zip = cd.ZipCode
                        mc.HasChanged = cd.HasChanged
                        ' Dependants keep both NeedsSync and the sync flag so that Save can
                        ' combine them when writing back.
                        mc.NeedsSync = cd.NeedsSync
                        mc.SyncToLacerte = cd.SyncToLacerte
                        Me.Add(mc)
                    End Sub)

                ' The contact itself is added last with ContactTypeID 1, and both ID and ContactID
                ' set to its ContactID.
                cm.ForEach(
                    Sub(c As Contact)
                        Dim mc As New MoreContacts
                        mc.ID = c.ContactID
                        mc.Address1 = c.AddressLine1
                        mc.Address2 = c.AddressLine2
                        mc.Address3 = c.AddressLine3
                        mc.City = c.City
                        mc.CompanyID = CompanyID
                        mc.ContactID = c.ContactID
                        mc.ContactTypeID = 1
                        mc.Country = c.Country
                        mc.CreatedBy = c.CreatedBy
                        mc.CreatedDate = c.CreatedDate
                        mc.Custom1 = c.Custom1
                        mc.Custom2 = c.Custom2
                        mc.Custom3 = c.Custom3
                        mc.Custom4 = c.Custom4
                        mc.Custom5 = c.Custom5
                        mc.DOB = c.DOB
                        mc.Email = c.EmailAddress
                        mc.Fax = c.FaxPhone
                        mc.FirstName = c.FirstName
                        ' Same FullName rule as for alternate contacts and dependants.
                        mc.FullName = c.FirstName & If(nz(c.LastName, "") <> "", " " & c.LastName, "")
                        mc.HomePhone = c.HomePhone
                        mc.IncludeInFormLetters = c.IncludeInFormLetters
                        mc.LastName = c.LastName
                        mc.Location = ""
                        mc.MobilePhone = c.MobilePhone
                        mc.ModifiedBy = c.ModifiedBy
                        mc.ModifiedDate = c.ModifiedDate
                        mc.Notes = c.Notes
                        mc.Pager = c.Pager
                        mc.Profession = nz(DLookup("fldProfession", "valTblProfessions", "fldProfessionID = " & c.ProfessionID), "")
                        mc.ProfessionID = c.ProfessionID
                        mc.Salutation = c.Salutation
                        ' SortOrder is fixed at 0 for contacts, so under OrderByNumber they rank
                        ' below any alternate contact or dependant with a positive SortOrder.
                        mc.SortOrder = 0
                        mc.SSN = c.SocialSecurityNum
                        mc.StateID = c.State
                        mc.Title = c.Title
                        mc.WorkExt = c.WorkExtension
                        mc.WorkPhone = c.WorkPhone
                        mc.Zip = c.ZipCode
                        mc.HasChanged = c.HasChanged
                        mc.NeedsSync = c.NeedsSync
                        Me.Add(mc)
                    End Sub)

                ' Sorting runs once, after all three sources are added. List.Sort is not stable,
                ' so items the comparer reports as equal, such as two with the same SortOrder, may
                ' end up in either order.
                Select Case sortOrder
                    Case Order.ContactTypes
                        Me.Sort(New OrderByContactType)

                    Case Order.LastName
                        Me.Sort(New OrderByLastName)

                    Case Order.FirstName
                        Me.Sort(New OrderByFirstName)

                    Case Order.Number
                        Me.Sort(New OrderByNumber)

                    Case Order.None
                        '// leave as-is, unsorted

                End Select

            End If
        End If

    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Appends a default-constructed item and returns it for the caller to fill; AddNew itself does
    ''' no database work. Save and Delete only reach a stored record once ContactID names an
    ''' existing contact and ContactTypeID is 1, 2 or 3 with a matching ID.
    ''' </summary>
    Public Function AddNew() As MoreContacts Implements IManagerObject(Of MoreContacts).AddNew
        Dim mc As New MoreContacts
        Me.Add(mc)
        Return mc
    End Function

    ''' <summary>
    ''' Removes the stored record behind an item, then the item itself. ContactTypeID picks the
    ''' action: 1 deletes the whole contact through ContactManager.Delete, while 2 and 3 find the
    ''' child by ID on the first loaded contact and pass it to the matching ContactManager delete
    ''' method.
    ''' </summary>
    Public Sub Delete(itm As MoreContacts) Implements IManagerObject(Of MoreContacts).Delete
        Dim mc As MoreContacts = itm

        ' A fresh ContactManager is loaded by the item's ContactID with company -1, so Delete does
        ' not depend on how this list was loaded.
        Dim cm As New ContactManager(mc.ContactID, ContactManager.ID_Type.ContactID, -1)
        If cm IsNot Nothing Then
            If cm.Count > 0 Then
                Dim c As Contact = cm(0)
                Select Case mc.ContactTypeID
                    Case 1
                        '// Contact
                        cm.Delete(c)

                    Case 2
                        '// AltContact
                        Dim ac As AltContact = c.AltContacts.Where(Function(acApply) acApply.AltContactID = mc.ID).FirstOrDefault
                        cm.DeleteAltContact(c, ac)

                    Case 3
                        '// Dependent
                        Dim cd As ContactDependant = c.Dependants.Where(Function(cdApply) cdApply.FamilyInfoID = mc.ID).FirstOrDefault
                        cm.DeleteDependent(c, cd)

                End Select
            End If
        End If

        ' Removal from the list runs whatever the database branch did, including when no contact
        ' was found or the type was not 1, 2 or 3. List.Remove locates the item through the
        ' default equality comparer.
        Me.Remove(mc)

    End Sub

    ''' <summary>
    ''' Writes every item back, one at a time. Each call loads and saves its own ContactManager, so
    ''' a list holding one contact and N related items makes N+1 separate loads and saves.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of MoreContacts).Save
        For Each mc As MoreContacts In Me
            Save(mc)
        Next
    End Sub

    ''' <summary>
    ''' Copies one item's fields onto the stored record that its ContactTypeID and ID select, then
    ''' saves the first loaded contact, the same object the alternate contacts and dependants were
    ''' found on.
    ''' </summary>
    Public Sub Save(mc As MoreContacts) Implements IManagerObject(Of MoreContacts).Save

        Dim cm As New ContactManager(mc.ContactID, ContactManager.ID_Type.ContactID, -1)
        If cm IsNot Nothing Then
            If cm.Count > 0 Then
                Dim c As Contact = cm(0)
                ' Derived fields are not written back: FullName and Profession text are rebuilt by
                ' the constructor, and only ProfessionID is stored.
                Select Case mc.ContactTypeID
                    Case 1
                        '// Contact
                        With c
                            ' Contacts have no Location, SortOrder or sync flag written here,
                            ' which matches the constructor giving contacts an empty Location and
                            ' SortOrder 0.
                            .AddressLine1 = mc.Address1
                            .AddressLine2 = mc.Address2
                            .AddressLine3 = mc.Address3
                            .City = mc.City
                            .Country = mc.Country
                            .CreatedBy = mc.CreatedBy
                            .CreatedDate = mc.CreatedDate
                            .Custom1 = mc.Custom1
                            .Custom2 = mc.Custom2
                            .Custom3 = mc.Custom3
                            .Custom4 = mc.Custom4
                            .Custom5 = mc.Custom5
                            .DOB = mc.DOB
                            .EmailAddress = mc.Email
                            .FaxPhone = mc.Fax
                            .FirstName = mc.FirstName
                            .HomePhone = mc.HomePhone
                            .IncludeInFormLetters = mc.IncludeInFormLetters
                            .LastName = mc.LastName
                            .MobilePhone = mc.MobilePhone
                            .ModifiedBy = mc.ModifiedBy
                            .ModifiedDate = mc.ModifiedDate
                            .Notes = mc.Notes
                            .Pager = mc.Pager
                            .ProfessionID = mc.ProfessionID
                            .Salutation = mc.Salutation
                            .SocialSecurityNum = mc.SSN
                            .State = mc.StateID
                            .Title = mc.Title
                            .WorkExtension = mc.WorkExt
                            .WorkPhone = mc.WorkPhone
                            .ZipCode = mc.Zip
                            .HasChanged = mc.HasChanged
                            .NeedsSync = mc.NeedsSync
                        End With

                    Case 2
                        '// AltContact
                        Dim ac As AltContact = c.AltContacts.Where(Function(acApply) acApply.AltContactID = mc.ID).FirstOrDefault
                        ' If no alternate contact has this ID, ac is Nothing and the first
                        ' assignment in this With block throws a NullReferenceException, so ID and
                        ' ContactID must stay as loaded.
                        With ac
                            .AddressLine1 = mc.Address1
                            .AddressLine2 = mc.Address2
                            .AddressLine3 = mc.Address3
                            .City = mc.City
                            .Country = mc.Country
                            .CreatedBy = mc.CreatedBy
                            .CreatedDate = mc.CreatedDate
                            .Custom1 = mc.Custom1
                            .Custom2 = mc.Custom2
                            .Custom3 = mc.Custom3
                            .Custom4 = mc.Custom4
                            .Custom5 = mc.Custom5
                            .DateOfBirth = mc.DOB
                            .EmailAddress = mc.Email
                            .Fax = mc.Fax
                            .FirstName = mc.FirstName
                            .HomePhone = mc.HomePhone
                            .IncludeInFormLetters = mc.IncludeInFormLetters
                            .LastName = mc.LastName
                            .Location = mc.Location
                            .Mobile = mc.MobilePhone
                            .ModifiedBy = mc.ModifiedBy
                            .ModifiedDate = mc.ModifiedDate
                            .Notes = mc.Notes
                            .Pager = mc.Pager
                            .ProfessionID = mc.ProfessionID
                            .Salutation = mc.Salutation
                            .SortOrder = mc.SortOrder
                            .StateID = mc.StateID
                            .Title = mc.Title
                            .WorkExt = mc.WorkExt
                            .WorkPhone = mc.WorkPhone
                            .Zip = mc.Zip
                            .HasChanged = mc.HasChanged
                            ' NeedsSync is stored only while the item's sync flag is also on.
                            ' Example: sync flag False with NeedsSync True stores False, and
                            ' AndAlso does not read NeedsSync once the flag is False.
                            .NeedsSync = mc.SyncToLacerte AndAlso mc.NeedsSync
                            .SyncToLacerte = mc.SyncToLacerte
                        End With

                    Case 3
                        '// Dependent
                        Dim cd As ContactDependant = c.Dependants.Where(Function(cdApply) cdApply.FamilyInfoID = mc.ID).FirstOrDefault
                        ' As with alternate contacts, a FamilyInfoID with no match leaves cd as
                        ' Nothing and the first assignment throws.
                        With cd
                            .AddressLine1 = mc.Address1
                            .AddressLine2 = mc.Address2
                            .AddressLine3 = mc.Address3
                            .City = mc.City
                            .Country = mc.Country
                            .CreatedBy = mc.CreatedBy
                            .CreatedDate = mc.CreatedDate
                            .Custom1 = mc.Custom1
                            .Custom2 = mc.Custom2
                            .Custom3 = mc.Custom3
                            .Custom4 = mc.Custom4
                            .Custom5 = mc.Custom5
                            .BirthDate = mc.DOB
                            .Email = mc.Email
                            .FaxNumber = mc.Fax
                            .FirstName = mc.FirstName
                            .HomePhone = mc.HomePhone
                            .IncludeInFormLetters = mc.IncludeInFormLetters
                            .LastName = mc.LastName
                            .MobileNumber = mc.MobilePhone
                            .ModifiedBy = mc.ModifiedBy
                            .ModifiedDate = mc.ModifiedDate
                            .Notes = mc.Notes
                            .PagerNumber = mc.Pager
                            .ProfessionID = mc.ProfessionID
                            .RelationshipTypeID = mc.RelationshipTypeID
                            .Salutation = mc.Salutation
                            .SortOrder = mc.SortOrder
                            .SSN = mc.SSN
                            .State = mc.StateID
                            .WorkPhoneExt = mc.WorkExt
                            .WorkPhone = mc.WorkPhone
                            .ZipCode = mc.Zip
                            .HasChanged = mc.HasChanged
                            ' Same combination as for alternate contacts: NeedsSync survives only
                            ' when the item's sync flag is True.
                            .NeedsSync = mc.SyncToLacerte AndAlso mc.NeedsSync

                            If mc.RelationshipTypeID = 9 Then
                                '/ always sync employees
                                .SyncToLacerte = True

                            Else
                                '// preserve current sync value if changed
                                .SyncToLacerte = mc.SyncToLacerte

                            End If
                        End With

                End Select

                ' The save runs for every ContactTypeID, including a value other than 1, 2 or 3,
                ' in which case nothing was copied before saving.
                cm.Save(c)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves one item's data to a record of another type under the same contact. Moving from a
    ''' contact (1) blanks the contact's fields and copies its data into a new alternate contact or
    ''' dependant. Moving an alternate contact or dependant to a contact swaps the two records' data
    ''' through ChangeContact. Moving between alternate contact and dependant creates a new child
    ''' from the item and deletes the old one. Neither this list nor mcFrom is updated, so items
    ''' read earlier keep their old type and ID.
    ''' </summary>
    Public Sub SwitchContactType(mcFrom As MoreContacts, mcToTypeID As Integer, companyID As Integer)

        ' The working ContactManager is loaded by the item's ContactID with company -1, the same
        ' way Save and Delete load it.
        Dim cm As New ContactManager(mcFrom.ContactID, ContactManager.ID_Type.ContactID, -1)
        ' A second manager is loaded for the same contact only to supply mcTemp, a scratch item
        ' that holds the old contact data and the new record's change flags; it is never added to
        ' this list.
        Dim mmTemp As New MoreContactsManager(mcFrom.ContactID, companyID)
        Dim mcTemp As MoreContacts = mmTemp.AddNew
        If cm IsNot Nothing Then
            If cm.Count > 0 Then
                ' A source and target of the same type, or any unlisted type, matches no inner
                ' case, so no data moves, but the contact is still saved at the end.
                Select Case mcFrom.ContactTypeID
                    Case 1
                        '// Contact
                        Select Case mcToTypeID
                            Case 2
                                '// AltContact
                                With cm(0)
                                    ' The contact row is kept but every data field is cleared to
                                    ' empty strings, zeros, False or NullDate, and its data then
                                    ' reappears on the new alternate contact; the contact's ID is
                                    ' left untouched.
                                    .AddressLine1 = ""
                                    .AddressLine2 = ""
                                    .AddressLine3 = ""
                                    .City = ""
                                    .Country = ""
                                    .CreatedBy = 0
                                    .CreatedDate = NullDate
                                    .Custom1 = ""
                                    .Custom2 = ""
                                    .Custom3 = ""
                                    .Custom4 = ""
                                    .Custom5 = ""
                                    .DOB = NullDate
                                    .EmailAddress = ""
                                    .FaxPhone = ""
                                    .FirstName = ""
                                    .HomePhone = ""
                                    .IncludeInFormLetters = False
                                    .LastName = ""
                                    .MobilePhone = ""
                                    .ModifiedBy = 0
                                    .ModifiedDate = NullDate
                                    .Notes = ""
                                    .Pager = ""
                                    .ProfessionID = 0
                                    .Salutation = ""
                                    .State = 0
                                    .Title = ""
                                    .WorkExtension = ""
                                    .WorkPhone = ""
                                    .ZipCode = ""
                                    .SocialSecurityNum = ""
                                End With
                                ' AddAltContact attaches a new child to the contact. Its creation
                                ' fields are not copied from mcFrom, and nz turns a null birth
                                ' date into NullDate.
                                Dim altC As AltContact = cm.AddAltContact(cm(0))
                                With altC
                                    .AddressLine1 = mcFrom.Address1
                                    .AddressLine2 = mcFrom.Address2
                                    .AddressLine3 = mcFrom.Address3
                                    .City = mcFrom.City
                                    .Country = mcFrom.Country
                                    .Custom1 = mcFrom.Custom1
                                    .Custom2 = mcFrom.Custom2
                                    .Custom3 = mcFrom.Custom3
                                    .Custom4 = mcFrom.Custom4
                                    .Custom5 = mcFrom.Custom5
                                    .DateOfBirth = nz(mcFrom.DOB, NullDate)
                                    .EmailAddress = mcFrom.Email
                                    .Fax = mcFrom.Fax
                                    .FirstName = mcFrom.FirstName
                                    .HomePhone = mcFrom.HomePhone
                                    .IncludeInFormLetters = mcFrom.IncludeInFormLetters
                                    .LastName = mcFrom.LastName
                                    .Mobile = mcFrom.MobilePhone
                                    .ModifiedBy = mcFrom.ModifiedBy
                                    .ModifiedDate = mcFrom.ModifiedDate
                                    .Notes = mcFrom.Notes
                                    .Pager = mcFrom.Pager
                                    .ProfessionID = mcFrom.ProfessionID
                                    .Salutation = mcFrom.Salutation
                                    .StateID = mcFrom.StateID
                                    .Title = mcFrom.Title
                                    .WorkExt = mcFrom.WorkExt
                                    .WorkPhone = mcFrom.WorkPhone
                                    .Zip = mcFrom.Zip
                                End With
                                mcTemp.HasChanged = altC.HasChanged
                                mcTemp.NeedsSync = altC.NeedsSync
                            Case 3
                                '// Dependent
                                With cm(0)
                                    ' Same clearing as the alternate-contact branch,
                                    ' SocialSecurityNum included, so afterwards the number is held
                                    ' only by the new dependant.
                                    .AddressLine1 = ""
                                    .AddressLine2 = ""
                                    .AddressLine3 = ""
                                    .City = ""
                                    .Country = ""
                                    .CreatedBy = 0
                                    .CreatedDate = NullDate
                                    .Custom1 = ""
                                    .Custom2 = ""
                                    .Custom3 = ""
                                    .Custom4 = ""
                                    .Custom5 = ""
                                    .DOB = NullDate
                                    .EmailAddress = ""
                                    .FaxPhone = ""
                                    .FirstName = ""
                                    .HomePhone = ""
                                    .IncludeInFormLetters = False
                                    .LastName = ""
                                    .MobilePhone = ""
                                    .ModifiedBy = 0
                                    .ModifiedDate = NullDate
                                    .Notes = ""
                                    .Pager = ""
                                    .ProfessionID = 0
                                    .Salutation = ""
                                    .State = 0
                                    .Title = ""
                                    .WorkExtension = ""
                                    .WorkPhone = ""
                                    .ZipCode = ""
                                    .SocialSecurityNum = ""
                                End With
                                ' The new dependant also takes the item's RelationshipTypeID and
                                ' sync flag, which have no slot on the contact that was cleared.
                                Dim cdep As ContactDependant = cm.AddDependent(cm(0))
                                With cdep
                                    .AddressLine1 = mcFrom.Address1
                                    .AddressLine2 = mcFrom.Address2
                                    .AddressLine3 = mcFrom.Address3
                                    .City = mcFrom.City
                                    .Country = mcFrom.Country
                                    .Custom1 = mcFrom.Custom1
                                    .Custom2 = mcFrom.Custom2
                                    .Custom3 = mcFrom.Custom3
                                    .Custom4 = mcFrom.Custom4
                                    .Custom5 = mcFrom.Custom5
                                    .BirthDate = nz(mcFrom.DOB, NullDate)
                                    .Email = mcFrom.Email
                                    .FaxNumber = mcFrom.Fax
                                    .FirstName = mcFrom.FirstName
                                    .HomePhone = mcFrom.HomePhone
                                    .IncludeInFormLetters = mcFrom.IncludeInFormLetters
                                    .LastName = mcFrom.LastName
                                    .MobileNumber = mcFrom.MobilePhone
                                    .ModifiedBy = mcFrom.ModifiedBy
                                    .ModifiedDate = mcFrom.ModifiedDate
                                    .Notes = mcFrom.Notes
                                    .PagerNumber = mcFrom.Pager
                                    .ProfessionID = mcFrom.ProfessionID
                                    .RelationshipTypeID = mcFrom.RelationshipTypeID
                                    .Salutation = mcFrom.Salutation
                                    .SSN = mcFrom.SSN
                                    .State = mcFrom.StateID
                                    .WorkPhoneExt = mcFrom.WorkExt
                                    .WorkPhone = mcFrom.WorkPhone
                                    .ZipCode = mcFrom.Zip
                                    .SyncToLacerte = mcFrom.SyncToLacerte

                                    '// fix ssn not being removed from the contact
                                    .SSN = mcFrom.SSN
                                End With
                                mcTemp.HasChanged = cdep.HasChanged
                                mcTemp.NeedsSync = cdep.NeedsSync
                        End Select

                        ' This save runs inside the contact branch, and the shared save after the
                        ' outer Select then runs again for the same contact.
                        cm.Save(cm(0))

                    Case 2
                        '// AltContact
                        Dim ac As AltContact = cm(0).AltContacts.Where(Function(acApply) acApply.AltContactID = mcFrom.ID).FirstOrDefault
                        Select Case mcToTypeID
                            Case 1
                                With cm(0)
                                    ' ChangeContact first copies the contact's current data into
                                    ' mcTemp, then overwrites the contact with mcFrom's data; the
                                    ' swap is finished when mcTemp's copy is written onto ac
                                    ' below.
                                    mcTemp = ChangeContact(cm(0), mcTemp, mcFrom)
                                End With
                                '// Contact
                                With ac
                                    ' ac now receives the former contact data, so the old primary
                                    ' becomes this alternate contact; e.g. switching alternate
                                    ' "Bob" with contact "Ann" leaves Bob as the contact and Ann
                                    ' as the alternate. ModifiedBy, ModifiedDate and the sync flag
                                    ' are not copied onto ac in this branch.
                                    .AddressLine1 = mcTemp.Address1
                                    .AddressLine2 = mcTemp.Address2
                                    .AddressLine3 = mcTemp.Address3
                                    .City = mcTemp.City
                                    .Country = mcTemp.Country
                                    .CreatedBy = mcTemp.CreatedBy
                                    .CreatedDate = mcTemp.CreatedDate
                                    .Custom1 = mcTemp.Custom1
                                    .Custom2 = mcTemp.Custom2
                                    .Custom3 = mcTemp.Custom3
                                    .Custom4 = mcTemp.Custom4
                                    .Custom5 = mcTemp.Custom5
                                    .DateOfBirth = nz(mcTemp.DOB, NullDate)
                                    .EmailAddress = mcTemp.Email
                                    .Fax = mcTemp.Fax
                                    .FirstName = mcTemp.FirstName
                                    .HomePhone = mcTemp.HomePhone
                                    .IncludeInFormLetters = mcTemp.IncludeInFormLetters
                                    .LastName = mcTemp.LastName
                                    .Mobile = mcTemp.MobilePhone
                                    .Notes = mcTemp.Notes
                                    .Pager = mcTemp.Pager
                                    .ProfessionID = mcTemp.ProfessionID
                                    .Salutation = mcTemp.Salutation
                                    .StateID = mcTemp.StateID
                                    .Title = mcTemp.Title
                                    .WorkExt = mcTemp.WorkExt
                                    .WorkPhone = mcTemp.WorkPhone
                                    .Zip = mcTemp.Zip
                                End With
                                mcTemp.HasChanged = ac.HasChanged
                                mcTemp.NeedsSync = ac.NeedsSync
                            Case 3
                                '// Dependent
                                Dim cdep As ContactDependant = cm.AddDependent(cm(0))
                                ' A new dependant is built from the alternate contact's data and
                                ' the original alternate contact is then deleted, so the data
                                ' moves instead of being duplicated; RelationshipTypeID comes from
                                ' the item.
                                With cdep
                                    .AddressLine1 = mcFrom.Address1
                                    .AddressLine2 = mcFrom.Address2
                                    .AddressLine3 = mcFrom.Address3
                                    .City = mcFrom.City
                                    .Country = mcFrom.Country
                                    .Custom1 = mcFrom.Custom1
                                    .Custom2 = mcFrom.Custom2
                                    .Custom3 = mcFrom.Custom3
                                    .Custom4 = mcFrom.Custom4
                                    .Custom5 = mcFrom.Custom5
                                    .BirthDate = nz(mcFrom.DOB, NullDate)
                                    .Email = mcFrom.Email
                                    .FaxNumber = mcFrom.Fax
                                    .FirstName = mcFrom.FirstName
                                    .HomePhone = mcFrom.HomePhone
                                    .IncludeInFormLetters = mcFrom.IncludeInFormLetters
                                    .LastName = mcFrom.LastName
                                    .MobileNumber = mcFrom.MobilePhone
                                    .Notes = mcFrom.Notes
                                    .PagerNumber = mcFrom.Pager
                                    .ProfessionID = mcFrom.ProfessionID
                                    .RelationshipTypeID = mcFrom.RelationshipTypeID
                                    .Salutation = mcFrom.Salutation
                                    .SSN = mcFrom.SSN
                                    .State = mcFrom.StateID
                                    .WorkPhoneExt = mcFrom.WorkExt
                                    .WorkPhone = mcFrom.WorkPhone
                                    .ZipCode = mcFrom.Zip
                                    .SyncToLacerte = mcFrom.SyncToLacerte
                                End With
                                mcTemp.HasChanged = cdep.HasChanged
                                mcTemp.NeedsSync = cdep.NeedsSync
                                '// remove altContact
                                cm.DeleteAltContact(cm(0), ac)
                        End Select

                    Case 3
                        '// Dependent
                        Dim cd As ContactDependant = cm(0).Dependants.Where(Function(cdApply) cdApply.FamilyInfoID = mcFrom.ID).FirstOrDefault
                        Select Case mcToTypeID
                            Case 1
                                With cm(0)
                                    ' Same swap as the alternate-contact branch: the contact takes
                                    ' mcFrom's data and mcTemp keeps the old contact data for cd.
                                    mcTemp = ChangeContact(cm(0), mcTemp, mcFrom)
                                End With
                                '// Contact
                                With cd
                                    ' cd receives the former contact data, including SSN and the
                                    ' modification fields, turning the old primary into this
                                    ' dependant.
                                    .AddressLine1 = mcTemp.Address1
                                    .AddressLine2 = mcTemp.Address2
                                    .AddressLine3 = mcTemp.Address3
                                    .City = mcTemp.City
                                    .Country = mcTemp.Country
                                    .CreatedBy = mcTemp.CreatedBy
                                    .CreatedDate = mcTemp.CreatedDate
                                    .Custom1 = mcTemp.Custom1
                                    .Custom2 = mcTemp.Custom2
                                    .Custom3 = mcTemp.Custom3
                                    .Custom4 = mcTemp.Custom4
                                    .Custom5 = mcTemp.Custom5
                                    .BirthDate = nz(mcTemp.DOB, NullDate)
                                    .Email = mcTemp.Email
                                    .FaxNumber = mcTemp.Fax
                                    .FirstName = mcTemp.FirstName
                                    .HomePhone = mcTemp.HomePhone
                                    .IncludeInFormLetters = mcTemp.IncludeInFormLetters
                                    .LastName = mcTemp.LastName
                                    .MobileNumber = mcTemp.MobilePhone
                                    .ModifiedBy = mcTemp.ModifiedBy
                                    .ModifiedDate = mcTemp.ModifiedDate
                                    .Notes = mcTemp.Notes
                                    .PagerNumber = mcTemp.Pager
                                    .ProfessionID = mcTemp.ProfessionID
                                    .RelationshipTypeID = mcTemp.RelationshipTypeID
                                    .Salutation = mcTemp.Salutation
                                    .SSN = mcTemp.SSN
                                    .State = mcTemp.StateID
                                    .WorkPhoneExt = mcTemp.WorkExt
                                    .WorkPhone = mcTemp.WorkPhone
                                    .ZipCode = mcTemp.Zip
                                End With
                                mcTemp.HasChanged = cd.HasChanged
                                mcTemp.NeedsSync = cd.NeedsSync
                            Case 2
                                '// AltContact
                                Dim ac As AltContact = cm.AddAltContact(cm(0))
                                ' A new alternate contact is built from the dependant's data,
                                ' including its sync flag, and the dependant is deleted after. SSN
                                ' and RelationshipTypeID are not copied, since the alternate
                                ' contact branch has no such fields.
                                With ac
                                    .AddressLine1 = mcFrom.Address1
                                    .AddressLine2 = mcFrom.Address2
                                    .AddressLine3 = mcFrom.Address3
                                    .City = mcFrom.City
                                    .Country = mcFrom.Country
                                    .Custom1 = mcFrom.Custom1
                                    .Custom2 = mcFrom.Custom2
                                    .Custom3 = mcFrom.Custom3
                                    .Custom4 = mcFrom.Custom4
                                    .Custom5 = mcFrom.Custom5
                                    .DateOfBirth = nz(mcFrom.DOB, NullDate)
                                    .EmailAddress = mcFrom.Email
                                    .Fax = mcFrom.Fax
                                    .FirstName = mcFrom.FirstName
                                    .HomePhone = mcFrom.HomePhone
                                    .IncludeInFormLetters = mcFrom.IncludeInFormLetters
                                    .LastName = mcFrom.LastName
                                    .Mobile = mcFrom.MobilePhone
                                    .ModifiedBy = mcFrom.ModifiedBy
                                    .ModifiedDate = mcFrom.ModifiedDate
                                    .Notes = mcFrom.Notes
                                    .Pager = mcFrom.Pager
                                    .ProfessionID = mcFrom.ProfessionID
                                    .Salutation = mcFrom.Salutation
                                    .StateID = mcFrom.StateID
                                    .Title = mcFrom.Title
                                    .WorkExt = mcFrom.WorkExt
                                    .WorkPhone = mcFrom.WorkPhone
                                    .Zip = mcFrom.Zip
                                    .SyncToLacerte = mcFrom.SyncToLacerte
                                End With
                                mcTemp.HasChanged = ac.HasChanged
                                mcTemp.NeedsSync = ac.NeedsSync
                                cm.DeleteDependent(cm(0), cd)
                        End Select

                End Select
                ' The first loaded contact is saved after every branch; it is the object the
                ' children were added to, changed on or deleted from.
                cm.Save(cm(0))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the contact's current values into mcTemp, then overwrites the contact with mcFrom's
    ''' values, and returns the same mcTemp object it was given. The copy has to come first: done
    ''' the other way round, mcTemp would hold mcFrom's data and the old contact data would be lost.
    ''' </summary>
    Private Function ChangeContact(c As Contact, mcTemp As MoreContacts, mcFrom As MoreContacts) As MoreContacts

        '// set McTemp values
        mcTemp.ID = c.ContactID
        ' mcTemp is shaped like a constructor-built contact (type 1, empty Location, SortOrder 0),
        ' except that no Profession text is looked up.
        mcTemp.Address1 = c.AddressLine1
        mcTemp.Address2 = c.AddressLine2
        mcTemp.Address3 = c.AddressLine3
        mcTemp.City = c.City
        mcTemp.CompanyID = c.CompanyID
        mcTemp.ContactID = c.ContactID
        mcTemp.ContactTypeID = 1
        mcTemp.Country = c.Country
        mcTemp.CreatedBy = c.CreatedBy
        mcTemp.CreatedDate = c.CreatedDate
        mcTemp.Custom1 = c.Custom1
        mcTemp.Custom2 = c.Custom2
        mcTemp.Custom3 = c.Custom3
        mcTemp.Custom4 = c.Custom4
        mcTemp.Custom5 = c.Custom5
        mcTemp.DOB = c.DOB
        mcTemp.Email = c.EmailAddress
        mcTemp.Fax = c.FaxPhone
        mcTemp.FirstName = c.FirstName
        ' Same FullName rule as in the constructor.
        mcTemp.FullName = c.FirstName & If(nz(c.LastName, "") <> "", " " & c.LastName, "")
        mcTemp.HomePhone = c.HomePhone
        mcTemp.IncludeInFormLetters = c.IncludeInFormLetters
        mcTemp.LastName = c.LastName
        mcTemp.Location = ""
        mcTemp.MobilePhone = c.MobilePhone
        mcTemp.ModifiedBy = c.ModifiedBy
        mcTemp.ModifiedDate = c.ModifiedDate
        mcTemp.Notes = c.Notes
        mcTemp.Pager = c.Pager
        mcTemp.ProfessionID = c.ProfessionID
        mcTemp.Salutation = c.Salutation
        mcTemp.SortOrder = 0
        mcTemp.SSN = c.SocialSecurityNum
        mcTemp.StateID = c.State
        mcTemp.Title = c.Title
        mcTemp.WorkExt = c.WorkExtension
        mcTemp.WorkPhone = c.WorkPhone
        mcTemp.Zip = c.ZipCode

        '/ set contact values
        With c
            ' Creation and modification fields also come from mcFrom, so the contact takes on the
            ' item's history values along with its data.
            .AddressLine1 = mcFrom.Address1
            .AddressLine2 = mcFrom.Address2
            .AddressLine3 = mcFrom.Address3
            .City = mcFrom.City
            .Country = mcFrom.Country
            .CreatedBy = mcFrom.CreatedBy
            .CreatedDate = mcFrom.CreatedDate
            .Custom1 = mcFrom.Custom1
            .Custom2 = mcFrom.Custom2
            .Custom3 = mcFrom.Custom3
            .Custom4 = mcFrom.Custom4
            .Custom5 = mcFrom.Custom5
            ' nz turns a null birth date from the item into NullDate before it reaches the
            ' contact.
            .DOB = nz(mcFrom.DOB, NullDate)
            .EmailAddress = mcFrom.Email
            .FaxPhone = mcFrom.Fax
            .FirstName = mcFrom.FirstName
            .HomePhone = mcFrom.HomePhone
            .IncludeInFormLetters = mcFrom.IncludeInFormLetters
            .LastName = mcFrom.LastName
            .MobilePhone = mcFrom.MobilePhone
            .ModifiedBy = mcFrom.ModifiedBy
            .ModifiedDate = mcFrom.ModifiedDate
            .Notes = mcFrom.Notes
            .Pager = mcFrom.Pager
            .ProfessionID = mcFrom.ProfessionID
            .Salutation = mcFrom.Salutation
            .SocialSecurityNum = mcFrom.SSN
            .State = mcFrom.StateID
            .Title = mcFrom.Title
            .WorkExtension = mcFrom.WorkExt
            .WorkPhone = mcFrom.WorkPhone
            .ZipCode = mcFrom.Zip
        End With

        ' The returned object is the mcTemp passed in, so reassigning it in the caller keeps the
        ' same reference.
        Return mcTemp

    End Function

#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Set by the first Dispose call so later calls skip the item loop.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Items are disposed only when disposing is True, as Dispose() passes; the flag is set in
        ' both cases, so any later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                '// first dispose of each MoreContacts object
                For Each mc As MoreContacts In Me
                    ' Each item is disposed but left in the list; the list itself is not cleared.
                    mc.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        '// do not change this code. put cleanup code in Dispose (disposing as boolean above
        Dispose(True)
        ' SuppressFinalize tells the runtime not to run a finalizer for this manager, since
        ' cleanup has already run.
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
