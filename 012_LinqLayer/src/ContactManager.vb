Imports System.Data.Linq
Imports System.Linq.Expressions

Partial Public Class ContactManager
    Inherits IRefreshableList(Of Contact)

    ''' <summary>
    ''' Gathers the entity IDs of every file path the path manager yields for the company with a
    ''' matching tax type. It then loads contacts whose current flag equals current and whose entity
    ''' type ID is in that set, sorted by entity type ID. Contacts with no entity type ID are never
    ''' loaded, and an empty set loads nothing.
    ''' </summary>
    Sub New(current As Boolean, company As Integer, lacerteTaxType As String)
        Dim lstEntities As New List(Of Integer)
        For Each filePath In New LacerteFilePathManager(company).Where(Function(x) x.LacerteTaxType = lacerteTaxType)
            lstEntities.AddRange(filePath.lstEntityIDs)
        Next

        LoadQuery(
            From x In db.tblContacts
            Where (x.fldCurrent = current) AndAlso x.fldEntityTypeID.HasValue AndAlso lstEntities.Contains(x.fldEntityTypeID.Value)
            Order By x.fldEntityTypeID)
    End Sub

    Sub New(ids As List(Of Integer))
        ' Despite the names, take is the offset and skip is the batch size. With 4500 IDs the loop
        ' queries IDs 0-1999, 2000-3999 and 4000-4499, then stops when take reaches 6000. Batching
        ' keeps each translated Contains list to at most 2000 values. An empty list still runs one
        ' query, which matches nothing.
        Dim take As Integer = 0, skip As Integer = 2000
        Do
            LoadQuery(
                From x In db.tblContacts
                Where ids.Skip(take).Take(skip).Contains(x.fldContactID))
            take += skip
        Loop Until take >= ids.Count
    End Sub

    Sub New(value As String, field As Field)
        ' Only the three custom fields handled here load anything; any other Field value leaves
        ' the manager empty.
        Select Case field
            Case ContactManager.Field.Custom1
                LoadQuery(
                    From x In db.tblContacts
                    Where x.fldCustom1 = value)
            Case ContactManager.Field.Custom2
                LoadQuery(
                    From x In db.tblContacts
                    Where x.fldCustom2 = value)
            Case ContactManager.Field.Custom5
                LoadQuery(
                    From x In db.tblContacts
                    Where x.fldCustom5 = value)
        End Select
    End Sub

    ''' <summary>
    ''' The caller builds the query from this manager's own data context db, so the query runs
    ''' against the same context as every other load.
    ''' </summary>
    Sub New(ByVal query As Func(Of PelriNorDataContext, IQueryable(Of tblContact)))
        LoadQuery(query(db))
    End Sub

    ''' <summary>
    ''' Maps each row to a Contact. For a row whose ID the manager already holds, the existing
    ''' instance is returned, so duplicate rows and reloads give shared objects. New contacts are
    ''' added to the manager, and the returned list keeps the query's order.
    ''' </summary>
    Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblContact))),
                              Optional ByVal applyAfterCompilation As Func(Of IQueryable(Of tblContact), IQueryable(Of tblContact)) = Nothing,
                              Optional dataLoadOptions As DataLoadOptions = Nothing) As IList(Of Contact)
        Dim listOfEntities As New List(Of Contact)

        ' applyAfterCompilation is applied to the compiled query's result, so a caller can narrow
        ' or reorder rows without changing the compiled expression; the identity function leaves
        ' the rows as they are.
        If applyAfterCompilation Is Nothing Then
            applyAfterCompilation = Function(x) x
        End If

        ' Deferred loading is switched off so related rows come only through load options. A
        ' failure setting either value is logged, and the query still runs with the context's
        ' current settings.
        Try
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If
            If dataLoadOptions IsNot Nothing Then
                db.LoadOptions = dataLoadOptions
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        ' The compiled delegate is local, so the expression is compiled again on every call of
        ' this method.
        Dim queryCompiled As Func(Of PelriNorDataContext, IQueryable(Of tblContact)) = CompiledQuery.Compile(query)

        For Each itm In applyAfterCompilation(queryCompiled(db))
            If Not ContainsKey(itm.fldContactID) Then
                Dim contact As New Contact(itm)

                ' With deferred loading off, these collections hold only rows the load options
                ' fetched eagerly, so they can be empty even when related rows exist.
                If itm.tblAltContacts.Count > 0 Then
                    For Each Alt In itm.tblAltContacts
                        contact.AltContacts.Add(New AltContact(Alt))
                    Next
                End If

                If itm.tblFamilyInfos.Count > 0 Then
                    For Each Dependant In itm.tblFamilyInfos
                        contact.Dependants.Add(New ContactDependant(Dependant))
                    Next
                End If

                Add(contact)
                listOfEntities.Add(contact)
            Else
                listOfEntities.Add(FirstOrDefault(itm.fldContactID))
            End If
        Next

        Return listOfEntities
    End Function

    ''' <summary>
    ''' Reuses an alternate contact already held by any loaded contact, matched on its ID. A row
    ''' with no match becomes a new AltContact that is returned but attached to no contact and not
    ''' added to the manager. Each row scans every loaded contact's AltContacts.
    ''' </summary>
    Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblAltContact))),
                              Optional ByVal applyAfterCompilation As Func(Of IQueryable(Of tblAltContact), IQueryable(Of tblAltContact)) = Nothing,
                              Optional dataLoadOptions As DataLoadOptions = Nothing) As IList(Of AltContact)
        Dim listOfEntities As New List(Of AltContact)

        If applyAfterCompilation Is Nothing Then
            applyAfterCompilation = Function(x) x
        End If

        Try
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If
            If dataLoadOptions IsNot Nothing Then
                db.LoadOptions = dataLoadOptions
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        Dim queryCompiled As Func(Of PelriNorDataContext, IQueryable(Of tblAltContact)) = CompiledQuery.Compile(query)

        For Each itm In applyAfterCompilation(queryCompiled(db))
            Dim existing = Me.SelectMany(Function(x) x.AltContacts).FirstOrDefault(Function(x) x.altContactID = itm.fldAltContactID)

            If existing Is Nothing Then
                Dim TmpAltContact As AltContact = New AltContact(itm)
                listOfEntities.Add(TmpAltContact)
            Else
                listOfEntities.Add(existing)
            End If
        Next

        Return listOfEntities
    End Function

    ''' <summary>
    ''' Same lookup as the alternate-contact overload, matched on FamilyInfoID across every loaded
    ''' contact's Dependants; new dependants are likewise returned unattached.
    ''' </summary>
    Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblFamilyInfo))),
                              Optional ByVal applyAfterCompilation As Func(Of IQueryable(Of tblFamilyInfo), IQueryable(Of tblFamilyInfo)) = Nothing,
                              Optional dataLoadOptions As DataLoadOptions = Nothing) As IList(Of ContactDependant)
        Dim listOfEntities As New List(Of ContactDependant)

        If applyAfterCompilation Is Nothing Then
            applyAfterCompilation = Function(x) x
        End If

        Try
            If db.DeferredLoadingEnabled Then
                db.DeferredLoadingEnabled = False
            End If
            If dataLoadOptions IsNot Nothing Then
                db.LoadOptions = dataLoadOptions
            End If
        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
        End Try

        Dim queryCompiled As Func(Of PelriNorDataContext, IQueryable(Of tblFamilyInfo)) = CompiledQuery.Compile(query)

        For Each itm In applyAfterCompilation(queryCompiled(db))
            Dim Dependent = Me.SelectMany(Function(x) x.Dependants).FirstOrDefault(Function(x) x.FamilyInfoID = itm.fldFamilyInfoID)

            If Dependent Is Nothing Then
                Dim TmpAltContact As ContactDependant = New ContactDependant(itm)
                listOfEntities.Add(TmpAltContact)
            Else
                listOfEntities.Add(Dependent)
            End If
        Next

        Return listOfEntities
    End Function

    ''' <summary>
    ''' Stores the load in client and calls it at once; calling client again reruns the same
    ''' expression against db through the public LoadQuery.
    ''' </summary>
    Private Sub LoadQuery(query As IQueryable(Of tblContact))
        DisposeOnRemove = False
        ' The cast to List works because the public LoadQuery always builds a List. That LoadQuery
        ' adds the contacts it loads to this manager itself. The query's own expression is the body:
        ' a compiled query reads a captured query as one value ("Sequence contains more than one element").
        client = Function() DirectCast(LoadQuery(Expression.Lambda(Of Func(Of PelriNorDataContext, IQueryable(Of tblContact)))(query.Expression, Expression.Parameter(GetType(PelriNorDataContext), "x"))), List(Of Contact))
        ' Each contact comes with its ContactInformation row (deferred loading is off): Save adds that
        ' row only to a contact that has none.
        If db.LoadOptions Is Nothing Then
            ' These defaults apply only when the context has no options yet. Options a caller set
            ' earlier are kept, and then ContactInformations is not added to them here.
            Dim options As New DataLoadOptions
            options.LoadWith(Of tblContact)(Function(x) x.ContactInformations)
            db.LoadOptions = options
        End If
        client()
    End Sub

    ''' <summary>
    ''' Shadows the base AddRange so every item goes through Add one at a time.
    ''' </summary>
    Public Shadows Sub AddRange(items As IEnumerable(Of Contact))
        For Each itm In items
            Add(itm)
        Next
    End Sub

    ''' <summary>
    ''' The lock object belongs to each manager: submits through one manager run one at a time, but
    ''' separate managers do not share this lock.
    ''' </summary>
    Private SyncRoot As New Object
    Private Sub SubmitChanges(db As PelriNorDataContext)
        SyncLock SyncRoot
            Utility.SubmitChanges(db)
        End SyncLock
    End Sub

    Public Overrides Function AddNew() As Contact
        Return CreateNew()
    End Function

    ''' <summary>
    ''' API requests keep the created and modified dates they carried, unless a date equals
    ''' Utility.NullDate. Other saves stamp ModifiedDate with local time only when the object has
    ''' changed. SubmitChanges then sends every pending change tracked by db, not only this
    ''' alternate contact. Errors are logged and then rethrown to the caller.
    ''' </summary>
    Public Sub SaveAltContact(altContact As AltContact)
        Try

            If altContact.IsOTApiRequest Then
                If Not altContact._otApiCreatedDate.Equals(Utility.NullDate) Then
                    altContact.CreatedDate = altContact._otApiCreatedDate
                End If
                If Not altContact._otApiModifedDate.Equals(Utility.NullDate) Then
                    altContact.ModifiedDate = altContact._otApiModifedDate
                End If
            Else
                If altContact.HasChanged Then
                    altContact.ModifiedDate = DateTime.Now
                End If
            End If


            SubmitChanges(db)

        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same date rules, submit and error handling as SaveAltContact, applied to a dependant.
    ''' </summary>
    Public Sub SaveDependent(dependent As ContactDependant)
        Try
            If dependent.IsOTApiRequest Then
                If Not dependent._otApiCreatedDate.Equals(Utility.NullDate) Then
                    dependent.CreatedDate = dependent._otApiCreatedDate
                End If
                If Not dependent._otApiModifedDate.Equals(Utility.NullDate) Then
                    dependent.ModifiedDate = dependent._otApiModifedDate
                End If
            Else
                If dependent.HasChanged Then
                    dependent.ModifiedDate = DateTime.Now
                End If
            End If

            SubmitChanges(db)

        Catch ex As Exception
            Utility.HandleExceptionXML(ex)
            Throw
        End Try
    End Sub

    Public Overrides Sub Save()
        ' Saves only contacts whose HasChanged is true, each through the Save overload that takes
        ' a Contact.
        For Each changed In Me.Where(Function(item) item.HasChanged)
            Save(changed)
        Next
    End Sub

    ''' <summary>
    ''' Each manager holds one delegate per handler. AddressOf Save binds to the Save overload
    ''' matching the event's signature, and the other delegate binds to OnRefreshRequested.
    ''' </summary>
    Private SaveRequestedHandler As New Contact.SaveRequestedEventHandler(AddressOf Save)
    Private RefreshRequestedHandler As New Contact.RefreshRequestedEventHandler(AddressOf OnRefreshRequested)
End Class
