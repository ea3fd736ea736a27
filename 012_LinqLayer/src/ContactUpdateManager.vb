' Keeps an in-memory list of queued contact-update rows read from tblContactUpdateQueues through
' the inherited db context, wrapping each row in a ContactUpdate. Each constructor stores a Loader
' closure and runs it once; Refresh runs the same closure again, which clears the list and
' refreshes the context before re-reading. LoadQuery merges further rows into the list by
' fldUpdateID without reloading it. The shared members work on the whole queue: ContactUpdateCount
' prunes entries that no longer differ from their contact and counts the rest, while
' ContactUpdated copies a saved contact's fields onto its queued update. Save, Delete and AddNew
' push changes through the same db context.
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports PortalServiceModel.bus.portal
Imports PortalServiceModel.web.management.contacts

Partial Public Class ContactUpdateManager
    Inherits IRefreshableList(Of ContactUpdate)

    ''' <summary>
    ''' Set once per constructor and reused by Refresh, so the filter or query chosen at
    ''' construction applies to every reload.
    ''' </summary>
    Private Loader As Func(Of List(Of ContactUpdate))

    Private Shared _dbContext As PelriNorDataContext = Nothing

    ''' <summary>
    ''' True until the first Loader run, so the constructor's load skips Clear and
    ''' RefreshDataContext and only later reloads reset the list.
    ''' </summary>
    Private initialLoad As Boolean = True
    ''' <summary>
    ''' Loads every queued update with no filter.
    ''' </summary>
    Public Sub New()
        Loader = Function()

                     If Not initialLoad Then
                         Clear()
                         RefreshDataContext()
                     End If
                     initialLoad = False

                     Dim infs As New List(Of ContactUpdate)
                     For Each inf In db.tblContactUpdateQueues
                         infs.Add(New ContactUpdate(inf))
                     Next
                     Return infs
                 End Function
        AddRange(Loader.Invoke)
    End Sub

    ''' <summary>
    ''' Loads queued updates matching id under the chosen filter.
    ''' </summary>
    Public Sub New(filterBy As ContactUpdateFilterBy, id As Integer)
        Loader = Function()
                     Dim query As Object = Nothing
                     If Not initialLoad Then
                         Clear()
                         RefreshDataContext()
                     End If

                     Select Case filterBy
                         Case ContactUpdateFilterBy.OfficeID
                             query = From x In db.tblContactUpdateQueues Where x.fldOfficeID = id
                         Case ContactUpdateFilterBy.ContactID
                             query = From x In db.tblContactUpdateQueues Where x.ContactID = id
                         Case ContactUpdateFilterBy.PortalID
                             ' The PortalID filter matches id against different tables depending
                             ' on this setting: with it on, id is compared to the contact's
                             ' TaxEntityID; with it off, to the PortalUserID in
                             ' ContactInformations.
                             If MyCompany.Cache(-1).MyCompany2.Portal2Enabled Then
                                 query = From x In db.tblContactUpdateQueues
                                         Join y In db.tblContacts On x.ContactID Equals y.fldContactID
                                         Where y.TaxEntityID = id
                                         Select x
                             Else
                                 query = From x In db.tblContactUpdateQueues
                                         Join y In db.ContactInformations On x.ContactID Equals y.ContactID
                                         Where y.PortalUserID = id
                                         Select x
                             End If
                     End Select
                     ' Set after the query is built, so only reloads made after construction clear
                     ' the list and refresh the context.
                     initialLoad = False

                     Dim infs As New List(Of ContactUpdate)
                     For Each inf In query
                         infs.Add(New ContactUpdate(inf))
                     Next
                     Return infs
                 End Function
        AddRange(Loader.Invoke)
    End Sub

    ''' <summary>
    ''' Takes a caller-built query that is invoked against db on every load, so it stays deferred
    ''' and sees the refreshed context on reloads.
    ''' </summary>
    Public Sub New(query As Func(Of PelriNorDataContext, IQueryable(Of tblContactUpdateQueue)))
        Loader = Function()
                     ' Unlike the other constructors, this loader sets DisposeOnRemove to False
                     ' each time it runs.
                     DisposeOnRemove = False
                     If Not initialLoad Then
                         Clear()
                         RefreshDataContext()
                     End If
                     initialLoad = False

                     Dim infs As New List(Of ContactUpdate)
                     For Each inf In query.Invoke(db)
                         infs.Add(New ContactUpdate(inf))
                     Next
                     Return infs
                 End Function
        AddRange(Loader.Invoke)
    End Sub

    ''' <summary>
    ''' Runs a compiled query, optionally reshaped by applyAfterCompilation, and returns the
    ''' matching updates. Rows already in the list are returned as the existing instances rather
    ''' than new wrappers.
    ''' </summary>
    Public Function LoadQuery(query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblContactUpdateQueue))),
                              Optional applyAfterCompilation As Func(Of IQueryable(Of tblContactUpdateQueue), IQueryable(Of tblContactUpdateQueue)) = Nothing,
                              Optional dataLoadOptions As DataLoadOptions = Nothing) As IList(Of ContactUpdate)
        Dim results As New List(Of ContactUpdate)
        If applyAfterCompilation Is Nothing Then
            ' With no post-step given, an identity function is used so the compiled result passes
            ' through unchanged.
            applyAfterCompilation = Function(x As IQueryable(Of tblContactUpdateQueue)) x
        End If

        Dim compiled As Func(Of PelriNorDataContext, IQueryable(Of tblContactUpdateQueue))
        ' LINQ to SQL refuses new LoadOptions once the context has run a query, so a failure here
        ' is reported through HandleExceptionXML and the query still runs with the options the
        ' context already has.
        Try
            If dataLoadOptions IsNot Nothing Then
                db.LoadOptions = dataLoadOptions
            End If
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on every call; nothing here caches the compiled
        ' delegate.
        compiled = CompiledQuery.Compile(Of PelriNorDataContext, IQueryable(Of tblContactUpdateQueue))(query)

        For Each inf As tblContactUpdateQueue In applyAfterCompilation.Invoke(compiled.Invoke(db))
            ' Deduplicates by fldUpdateID: a row with an id already in the list is not added
            ' twice, and the list's existing item goes into the results instead, so callers and
            ' the list share one instance.
            If Not ContainsKey(inf.fldUpdateID) Then
                Dim upd As New ContactUpdate(inf)
                Add(upd)
                results.Add(upd)
            Else
                results.Add(FirstOrDefault(inf.fldUpdateID))
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Selects which column the id passed to the filtered constructor is compared against.
    ''' </summary>
    Public Enum ContactUpdateFilterBy
        OfficeID
        ContactID
        PortalID
    End Enum

    ''' <summary>
    ''' Reading this property has side effects: it loads the queue (all of it for a super admin,
    ''' otherwise only rows whose fldOfficeID equals the current CompanyID), deletes entries whose
    ''' fields all match their contact, saves, and returns how many remain. For example, 5 loaded
    ''' entries with 2 identical to their contacts leave a count of 3.
    ''' </summary>
    Public Shared ReadOnly Property ContactUpdateCount As Integer
        Get
            Dim count As Integer = 0
            If LinqLayer.OTMy.MyNamespace.SuperAdmin Then
                Using contactUpdates As New ContactUpdateManager
                    ' Entries are collected first and deleted in a second pass because Delete
                    ' removes items from the list being enumerated.
                    Dim badUpdates As New List(Of ContactUpdate)
                    For Each update As ContactUpdate In contactUpdates
                        If ChangeCount(update) = 0 Then
                            badUpdates.Add(update)
                        End If
                    Next
                    For Each badUpdate As ContactUpdate In badUpdates
                        contactUpdates.Delete(badUpdate)
                    Next
                    ' Delete already submits each removal, so this Save only writes entries whose
                    ' HasChanged is set.
                    contactUpdates.Save()
                    count = contactUpdates.Count
                End Using
            Else
                Using contactUpdates As New ContactUpdateManager(ContactUpdateFilterBy.OfficeID, LinqLayer.OTMy.MyNamespace.CompanyID)
                    Dim badUpdates As New List(Of ContactUpdate)
                    For Each update As ContactUpdate In contactUpdates
                        If ChangeCount(update) = 0 Then
                            badUpdates.Add(update)
                        End If
                    Next
                    For Each badUpdate As ContactUpdate In badUpdates
                        contactUpdates.Delete(badUpdate)
                    Next
                    contactUpdates.Save()
                    count = contactUpdates.Count
                End Using
            End If
            Return count
        End Get
    End Property

    ''' <summary>
    ''' Copies the contact's current values onto the first queued update for that contact and saves
    ''' only that item; if no update is queued, nothing is written.
    ''' </summary>
    Public Shared Sub ContactUpdated(contact As Contact)
        Using updates As New ContactUpdateManager
            Dim update As ContactUpdate = (From u In updates Where u.ContactID = contact.ContactID).FirstOrDefault
            If update Is Nothing Then Exit Sub
            With update
                ' The contact's FullName is stored in CompanyName, matching the pairing
                ' ChangeCount uses when comparing.
                .CompanyName = nz(contact.FullName, "")
                .PrintAs = nz(contact.PrintAs, "")
                .AddressLine1 = nz(contact.AddressLine1, "")
                .AddressLine2 = nz(contact.AddressLine2, "")
                .AddressLine3 = nz(contact.AddressLine3, "")
                .City = nz(contact.City, "")
                ' State is assigned as it stands, without the nz call applied to the other fields.
                .State = contact.State
                .ZipCode = nz(contact.ZipCode, "")
                .Country = nz(contact.Country, "")
                .EmailAddress = nz(contact.EmailAddress, "")
                .WebAddress = nz(contact.WebAddress, "")
                .TwitterPageLink = nz(contact.TwitterPage, "")
                .FacebookPageLink = nz(contact.FacebookPage, "")
                .LinkedInPageLink = nz(contact.LinkedInPage, "")
                .FirstName = nz(contact.FirstName, "")
                .LastName = nz(contact.LastName, "")
                .Title = nz(contact.Title, "")
                .WorkPhone = nz(contact.WorkPhone, "")
                .FaxPhone = nz(contact.FaxPhone, "")
                .MobilePhone = nz(contact.MobilePhone, "")
                .ExtraPhone1 = nz(contact.ExtraPhone1, "")
                .IntPhone = nz(contact.IntPhone, "")

                .Custom1 = nz(contact.Custom1, "")
                .Custom2 = nz(contact.Custom2, "")
                .Custom3 = nz(contact.Custom3, "")
                .Custom4 = nz(contact.Custom4, "")
                .Custom5 = nz(contact.Custom5, "")
            End With
            updates.Save(update)
        End Using
    End Sub

    ''' <summary>
    ''' Counts how many fields of a queued update differ from the stored contact, adding one per
    ''' differing field. If the contact is not found, the result is 0, so ContactUpdateCount deletes
    ''' that entry.
    ''' </summary>
    Private Shared Function ChangeCount(inf As ContactUpdate)
        Dim changes As Integer = 0

        Using contacts As New ContactManager(New List(Of Integer)({inf.ContactID}))
            Dim orig As Contact = (From c In contacts Where c.ContactID = inf.ContactID).FirstOrDefault

            If orig IsNot Nothing Then
                ' Each text comparison passes both sides through nz with an empty-string default
                ' and trims them, so leading or trailing spaces alone never count as a change.
                If nz(inf.CompanyName, "").Trim <> nz(orig.FullName, "").Trim Then changes += 1
                If nz(inf.PrintAs, "").Trim <> nz(orig.PrintAs, "").Trim Then changes += 1
                If nz(inf.AddressLine1, "").Trim <> nz(orig.AddressLine1, "").Trim Then changes += 1
                If nz(inf.AddressLine2, "").Trim <> nz(orig.AddressLine2, "").Trim Then changes += 1
                If nz(inf.AddressLine3, "").Trim <> nz(orig.AddressLine3, "").Trim Then changes += 1
                If nz(inf.City, "").Trim <> nz(orig.City, "").Trim Then changes += 1
                Using states As New StateManager
                    ' The update holds a state abbreviation while the contact holds a numeric
                    ' StateID, so the abbreviation is looked up first; for example, if the
                    ' abbreviation finds a State whose StateID is 44 and orig.State is 44, no
                    ' change is counted. An abbreviation that finds no State is compared as 0.
                    If nz(states.Find(Function(s As State) s.Abbreviation = inf.StateID)?.StateID, 0) <> nz(orig.State, 0) Then changes += 1
                End Using
                If nz(inf.ZipCode, "").Trim <> nz(orig.ZipCode, "").Trim Then changes += 1
                If nz(inf.Country, "").Trim <> nz(orig.Country, "").Trim Then changes += 1
                If nz(inf.EmailAddress, "").Trim <> nz(orig.EmailAddress, "").Trim Then changes += 1
                If Not String.IsNullOrWhiteSpace(inf.WebAddress) Then
                    If Not inf.WebAddress.ToLower.Contains("http://") AndAlso
                        Not inf.WebAddress.ToLower.Contains("https://") Then
                        inf.WebAddress = "http://" & inf.WebAddress
                    End If
                End If
                If nz(inf.WebAddress, "").Trim <> nz(orig.WebAddress, "").Trim Then changes += 1
                If nz(inf.TwitterPageLink, "").Trim <> nz(orig.TwitterPage, "").Trim Then changes += 1
                If nz(inf.FacebookPageLink, "").Trim <> nz(orig.FacebookPage, "").Trim Then changes += 1
                If nz(inf.LinkedInPageLink, "").Trim <> nz(orig.LinkedInPage, "").Trim Then changes += 1
                If nz(inf.FirstName, "").Trim <> nz(orig.FirstName, "").Trim Then changes += 1
                If nz(inf.LastName, "").Trim <> nz(orig.LastName, "").Trim Then changes += 1
                If nz(inf.Title, "").Trim <> nz(orig.Title, "").Trim Then changes += 1
                ' Phone numbers from the update go through FormatPhoneNumber before comparing
                ' while the contact's stored values are compared as they are, so only the update
                ' side is reformatted.
                If nz(FormatPhoneNumber(inf.WorkPhone), "").Trim <> nz(orig.WorkPhone, "").Trim Then changes += 1
                If nz(FormatPhoneNumber(inf.HomePhone), "").Trim <> nz(orig.HomePhone, "").Trim Then changes += 1
                If nz(FormatPhoneNumber(inf.FaxPhone), "").Trim <> nz(orig.FaxPhone, "").Trim Then changes += 1
                If nz(FormatPhoneNumber(inf.MobilePhone), "").Trim <> nz(orig.MobilePhone, "").Trim Then changes += 1
                If nz(FormatPhoneNumber(inf.ExtraPhone1), "").Trim <> nz(orig.ExtraPhone1, "").Trim Then changes += 1
                If nz(inf.IntPhone, "").Trim <> nz(orig.IntPhone, "").Trim Then changes += 1
                If nz(inf.Custom1, "").Trim <> nz(orig.Custom1, "").Trim Then changes += 1
                If nz(inf.Custom2, "").Trim <> nz(orig.Custom2, "").Trim Then changes += 1
                If nz(inf.Custom3, "").Trim <> nz(orig.Custom3, "").Trim Then changes += 1
                If nz(inf.Custom4, "").Trim <> nz(orig.Custom4, "").Trim Then changes += 1
                If nz(inf.Custom5, "").Trim <> nz(orig.Custom5, "").Trim Then changes += 1
            End If
        End Using

        Return changes

    End Function

    ''' <summary>
    ''' The new item is only added to the list; it reaches the database when saved, where its
    ''' Identity of 0 causes an insert.
    ''' </summary>
    Public Overrides Function AddNew() As ContactUpdate
        Dim d As New ContactUpdate
        Add(d)
        Return d
    End Function

    Public Overrides Sub Delete(itm As ContactUpdate)
        ' Deleted is raised before the row is removed. An item with Identity 0 was never inserted,
        ' so there is no row to delete, but the submit and list removal still happen.
        RaiseDeleted(itm)
        If itm.Identity <> 0 Then db.tblContactUpdateQueues.DeleteOnSubmit(itm.ContactUpdateTable)
        Utility.SubmitChanges(db)
        Remove(itm)
    End Sub

    ''' <summary>
    ''' Relies on Loader clearing the list first on reloads, so AddRange does not duplicate items.
    ''' </summary>
    Public Overloads Sub Refresh()
        AddRange(Loader.Invoke)
    End Sub

    Public Overloads Overrides Sub Refresh(id As Integer)
        MyBase.Refresh(id)
    End Sub

    Public Overrides Sub RefreshItem(itm As ContactUpdate)

        ' OverwriteCurrentValues replaces the row's values with the database values, discarding
        ' unsaved edits to this item.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ContactUpdateTable)
    End Sub

    ''' <summary>
    ''' Only items flagged HasChanged are submitted, one submit per item.
    ''' </summary>
    Public Overrides Sub Save()
        For Each c As ContactUpdate In Me
            If c.HasChanged Then Save(c)
        Next
    End Sub

    Public Overrides Sub Save(itm As ContactUpdate)
        ' Identity 0 marks a row never inserted, so it is queued for insert; otherwise the context
        ' already tracks its edits.
        If itm.Identity = 0 Then
            db.tblContactUpdateQueues.InsertOnSubmit(itm.ContactUpdateTable)
        End If
        Utility.SubmitChanges(db)
        ' The flag is cleared only after the submit succeeds.
        itm.HasChanged = False
        ' IsNew decides whether Added or Modified is raised, and is cleared so a later save raises
        ' Modified.
        If itm.IsNew Then
            RaiseAdded(itm)
            itm.IsNew = False
        Else
            RaiseModified(itm)
        End If
    End Sub
End Class
