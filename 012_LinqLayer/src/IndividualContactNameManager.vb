''' <summary>
''' Keeps the names tied to contacts: the main contact, alternate contacts and dependents, each held
''' as an IndividualContactName. GetFiltered builds one sub-manager per contact ID and caches it, so
''' repeated calls return the same instance. getContacts fills it from tblContacts, tblAltContacts
''' and tblFamilyInfo. Save inserts new names with SQL and adds them to any cached sub-list, and
''' Reload replaces a cached sub-list after re-reading the rows. Nothing is deleted, and names that
''' already have an ID are not rewritten.
''' </summary>
Public Class IndividualContactNameManager
    Inherits IRefreshableList(Of IndividualContactName)

    ''' <summary>
    ''' Keyed by contact ID; each value is a separate manager holding only that contact's
    ''' de-duplicated names, plus names later saved for it.
    ''' </summary>
    Private QueryCache As New Dictionary(Of Integer, IndividualContactNameManager)

    Property QueriedContactID As Integer

    ''' <summary>
    ''' Obsolete with error True, so any call fails to compile; a name must always carry its contact
    ''' ID and type.
    ''' </summary>
    <Obsolete("Please use AddNew(ContactID, Type) instead", True)> Overrides Function AddNew() As IndividualContactName
    End Function

    ''' <summary>
    ''' The new item has no ID yet, so the next Save treats it as an insert; nothing reaches the
    ''' database before then.
    ''' </summary>
    Overloads Function AddNew(ContactID As Integer, Type As IndividualContactName.ContactType) As IndividualContactName
        'Create a new record and add it to this collection.
        Dim tmp As New IndividualContactName
        tmp.ContactID = ContactID
        tmp.Type = Type

        Me.Add(tmp)

        Return tmp
    End Function

    ''' <summary>
    ''' Only items whose ID is 0 are written; for the others Save(c) does nothing.
    ''' </summary>
    Overrides Sub Save()
        'Loop through all contact names and call the save method for each
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    ''' <summary>
    ''' Contact and Alternate names both go to tblAltContacts; only Dependent rows also store the
    ''' initial.
    ''' </summary>
    Overloads Overrides Sub Save(c As IndividualContactName)
        If c.ID = 0 Then
            'If the contact record is new, then insert it.
            If c.Type = IndividualContactName.ContactType.Contact OrElse c.Type = IndividualContactName.ContactType.Alternate Then
                ' Each single quote is doubled so it stays inside the SQL literal, e.g. O'Neil is
                ' written as O''Neil.
                Utility.RunSQL("INSERT INTO tblAltContacts (fldContactID,fldFirstName,fldLastName)" &
                               " VALUES (" & c.ContactID & ",'" & c.FirstName.Replace("'", "''") & "','" & c.LastName.Replace("'", "''") & "')")

                ' The new ID is taken as the largest fldAltContactID in the table after the
                ' insert.
                c.ID = Utility.DLookup("TOP 1 fldAltContactID", "tblAltContacts ORDER BY fldAltContactID DESC", "")

                If QueryCache.ContainsKey(c.ContactID) Then
                    QueryCache(c.ContactID).Add(c)

                    ' The sub-list is re-sorted by Name so the new entry sits in the same order
                    ' that getContacts produces.
                    QueryCache(c.ContactID).Sort(Function(a, b) If(a.Name < b.Name, -1, If(a.Name > b.Name, 1, 0)))
                End If
            ElseIf c.Type = IndividualContactName.ContactType.Dependent Then
                Utility.RunSQL("INSERT INTO tblFamilyInfo (fldContactID,fldFirstName,fldLastName,fldMiddleInitial)" &
                               " VALUES (" & c.ContactID & ",'" & c.FirstName.Replace("'", "''") & "','" & c.LastName.Replace("'", "''") & "','" & c.Initial.Replace("'", "''") & "')")

                c.ID = Utility.DLookup("TOP 1 fldFamilyInfoID", "tblFamilyInfo ORDER BY fldFamilyInfoID DESC", "")

                If QueryCache.ContainsKey(c.ContactID) Then
                    QueryCache(c.ContactID).Add(c)

                    QueryCache(c.ContactID).Sort(Function(a, b) If(a.Name < b.Name, -1, If(a.Name > b.Name, 1, 0)))
                End If
            End If

            ' Raised for every item that entered with ID 0, whichever branch ran.
            RaiseAdded(c)
        End If
    End Sub

    <Obsolete("This manager cannot delete items", True)> Overrides Sub Delete(itm As IndividualContactName)
    End Sub

    ''' <summary>
    ''' Only raises the refreshed event; no data is read again.
    ''' </summary>
    Overloads Sub Refresh()
        RaiseListRefreshed(Me.GetType)
    End Sub


    ''' <summary>
    ''' Acts only for a contact already cached by GetFiltered; other IDs are ignored.
    ''' </summary>
    Sub Reload(ContactID As Integer)

        If QueryCache.ContainsKey(ContactID) Then
            ' Overwrites in-memory entity values with the database rows, so the rebuild below does
            ' not read stale data.
            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, db.tblContacts.Where(Function(x) x.fldContactID = ContactID))

            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, db.tblAltContacts.Where(Function(x) ContactID = x.fldContactID Or False))

            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, db.tblFamilyInfos.Where(Function(x) ContactID = x.fldContactID Or False))

            ' The old items are removed first; otherwise getContacts would see them before the
            ' fresh ones, and the duplicate filter would keep the stale copies.
            Me.RemoveAll(Function(itm) itm.ContactID = ContactID)


            QueryCache(ContactID) = getContacts(ContactID)
            QueryCache(ContactID).QueriedContactID = ContactID

            RaiseListReloaded(Me.GetType, ContactID)

        End If
    End Sub

    Public Function GetFiltered(ContactID As Integer) As IndividualContactNameManager

        ' Zero means no contact, so no sub-list is built or cached.
        If ContactID = 0 Then Return Nothing

        If Not QueryCache.ContainsKey(ContactID) Then

            QueryCache.Add(ContactID, getContacts(ContactID))
            QueryCache(ContactID).QueriedContactID = ContactID
        End If

        Return QueryCache(ContactID)
    End Function

    ''' <summary>
    ''' Returns an empty manager when the contact ID has no row in tblContacts. Each row found is
    ''' also appended to this manager, and the result is drawn from it.
    ''' </summary>
    Private Function getContacts(ContactID As Integer) As IndividualContactNameManager

        'Reload all of the contact names from the DB
        If Utility.DCount("fldContactID", "tblContacts", "fldContactID = " & ContactID) > 0 Then

            'Pull actual contacts
            Dim contacts = db.tblContacts.Where(Function(x) x.fldContactID = ContactID)
            For Each cnt In contacts
                Dim tmp As New IndividualContactName
                tmp.ContactID = cnt.fldContactID
                ' A main contact uses its own contact ID as its ID.
                tmp.ID = cnt.fldContactID
                tmp.Type = IndividualContactName.ContactType.Contact
                tmp.FirstName = Trim(CStr(nz(cnt.fldFirstName, "")))
                tmp.LastName = Trim(CStr(nz(cnt.fldLastName, "")))
                tmp.Initial = Trim(CStr(nz(cnt.fldContactMiddleInitial, "")))

                ' Names that come out empty after trimming are skipped.
                If tmp.Name <> "" Then
                    MyBase.Add(tmp)
                End If
            Next

            'Pull alternate contacts
            Dim alts = db.tblAltContacts.Where(Function(x) ContactID = x.fldContactID Or False)
            For Each cnt In alts
                Dim tmp As New IndividualContactName
                tmp.FirstName = Trim(CStr(nz(cnt.fldFirstName, "")))
                tmp.LastName = Trim(CStr(nz(cnt.fldLastName, "")))
                tmp.ContactID = CInt(cnt.fldContactID)
                tmp.ID = cnt.fldAltContactID
                tmp.Type = IndividualContactName.ContactType.Alternate

                If tmp.Name <> "" Then
                    MyBase.Add(tmp)
                End If
            Next

            'Pull family members (dependents)
            Dim members = db.tblFamilyInfos.Where(Function(x) ContactID = x.fldContactID Or False)
            For Each cnt In members
                Dim tmp As New IndividualContactName
                tmp.FirstName = Trim(CStr(nz(cnt.fldFirstName, "")))
                tmp.LastName = Trim(CStr(nz(cnt.fldLastName, "")))
                tmp.ContactID = CInt(cnt.fldContactID)
                tmp.Initial = Trim(CStr(nz(cnt.fldMiddleInitial, "")))
                tmp.ID = cnt.fldFamilyInfoID
                tmp.Type = IndividualContactName.ContactType.Dependent

                If tmp.Name <> "" Then
                    MyBase.Add(tmp)
                End If
            Next

            'Clear out any duplicates (contacts admin adds existing 
            ' beneficiaries as dependents)

            Dim rv As New IndividualContactNameManager
            Dim seen As New List(Of String)

            ' The sort by Name brings duplicates together, and the first of each kept name wins.
            ' Rows are appended in the order contact, alternates, dependents, so when a dependent
            ' repeats the main contact's name, the contact entry survives.
            For Each itm In Me.Where(Function(x) x.ContactID = ContactID).OrderBy(Function(x) x.Name)
                If Not seen.Contains(itm.Name) Then
                    rv.Add(itm)
                    seen.Add(itm.Name)
                End If
            Next

            Return rv

        End If

        Return New IndividualContactNameManager
    End Function

    ''' <summary>
    ''' Obsolete with error True: refreshing needs the item's contact ID, not an item ID.
    ''' </summary>
    <Obsolete("Do not use this.", True)> Overloads Overrides Sub RefreshItem(itemID As Integer)

    End Sub
    Overloads Overrides Sub RefreshItem(itm As IndividualContactName)
        ' Rebuilds the whole cached list for the item's contact, and only if that contact was
        ' cached.
        Reload(itm.ContactID)
    End Sub

End Class
