' Keeps an in-memory list of TimeCard wrappers around tblTimeCard rows and fills it from LINQ to
' SQL queries against db. Each constructor hands its arguments to the matching Load overload. Each
' Load stores a closure in client, clears the list and refills it from that closure. LoadQuery
' instead merges query results into the current list, and the AddTimeCard methods append rows
' without clearing it. Every add path goes through the shadowing Add, which raises TimeCardAdded
' and subscribes to each card's conflict, zero-time and project-time events; Remove and RemoveAll
' unsubscribe those handlers again.
Partial Public Class TimeCardManager
    Inherits IRefreshableList(Of TimeCard)
    ''' <summary>
    ''' Raised by Add only after the card is already in the base list, so subscribers can look it up
    ''' there.
    ''' </summary>
    Public Shadows Event TimeCardAdded As TimeCardAddedEventHandler
    Public Event ConflictDetected As ConflictDetectedEventHandler
    Public Event ZeroTimeDetected As ZeroTimeDetectedEventHandler
    Private Property ProjectDataNeedsUpdated As Boolean = False

    ''' <summary>
    ''' Merges rather than replaces: the list is not cleared and client is left unchanged. The
    ''' returned list holds one card per result row, in query order. It mixes newly wrapped cards
    ''' with the existing instances the list already holds for the same fldTimeCardID.
    ''' </summary>
    Public Function LoadQuery(query As System.Linq.Expressions.Expression(Of System.Func(Of PelriNorDataContext, IQueryable(Of tblTimeCard))),
                              Optional applyAfterCompile As Func(Of IQueryable(Of tblTimeCard), IQueryable(Of tblTimeCard)) = Nothing,
                              Optional ByVal options As System.Data.Linq.DataLoadOptions = Nothing) As IList(Of TimeCard)
        Dim tmEnum As New List(Of TimeCard)

        ' The identity default lets the loop below always call applyAfterCompile, whether or not
        ' the caller supplied one.
        If applyAfterCompile Is Nothing Then applyAfterCompile = Function(x) x

        Try
            ' In LINQ to SQL, DeferredLoadingEnabled and LoadOptions can only be changed before
            ' the context has run a query; later they throw InvalidOperationException. That
            ' exception is caught and logged here, and the query still runs with the settings
            ' already in place.
            If db.DeferredLoadingEnabled Then db.DeferredLoadingEnabled = False
            If options IsNot Nothing Then db.LoadOptions = options
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try

        ' The expression is compiled again on every call, so repeated calls pay the compile cost
        ' each time.
        Dim comp = System.Data.Linq.CompiledQuery.Compile(query)
        For Each tbtmp In applyAfterCompile(comp(db))
            ' A row whose ID is already present is not wrapped twice. The existing TimeCard is
            ' reused so its event handlers and pending edits stay in one object.
            If Not Me.ContainsKey(tbtmp.fldTimeCardID) Then
                Dim tmTmp As New TimeCard(tbtmp)
                ' Going through Add rather than the base list raises TimeCardAdded and wires the
                ' card's events.
                Me.Add(tmTmp)
                tmEnum.Add(tmTmp)
            Else
                tmEnum.Add(Me.FirstOrDefault(tbtmp.fldTimeCardID))

            End If

        Next

        Return tmEnum
    End Function

    ''' <summary>
    ''' With the default LoadAll the whole table is read; any other Load_Type leaves the list empty.
    ''' </summary>
    Sub New(Optional loadType As Load_Type = Load_Type.LoadAll)
        Call Load(loadType)
    End Sub

    Sub New(ByVal idList As List(Of Integer))
        Call Load(idList)
    End Sub
    Sub New(ByVal ProjectID As Integer, ByVal Invoiced As Boolean)
        Call Load(ProjectID, Invoiced)
    End Sub
    Sub New(ByVal EmployeeID As Integer)
        Call Load(EmployeeID)
    End Sub
    Sub New(ByVal EmployeeID As Integer, ByVal dtDate As DateTime)
        Call Load(EmployeeID, dtDate)
    End Sub
    Sub New(ByVal EmployeeID As Integer, ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        Call Load(EmployeeID, StartDate, EndDate)
    End Sub
    Sub New(ByVal BillingContactID As Integer, ByVal Invoiced As InvoicedType)
        Call Load(BillingContactID, Invoiced)
    End Sub
    Sub New(ByVal BillingContactID As Integer, ByVal employeeID As Integer, ByVal Invoiced As InvoicedType)
        Call Load(BillingContactID, employeeID, Invoiced)
    End Sub
    Sub New(ByVal BillingContactIDs As List(Of Integer), ByVal Invoiced As InvoicedType)
        Call Load(BillingContactIDs, Invoiced)
    End Sub
    Sub New(ByVal BillingContactID As Integer, ByVal Invoiced As InvoicedType, startDate As DateTime, endDate As DateTime)
        Call Load(BillingContactID, Invoiced, startDate, endDate)
    End Sub
    Sub New(ByVal Invoiced As InvoicedType)
        Call Load(Invoiced)
    End Sub
    ''' <summary>
    ''' A True flag picks the Load overload that also drops paid-time-off work codes. That overload
    ''' does not read the Boolean value itself, so passing False is what keeps PTO rows.
    ''' </summary>
    Sub New(invoiced As InvoicedType, current As Boolean)
        If current Then
            Call Load(invoiced, True)
        Else
            Call Load(invoiced)
        End If

    End Sub
    Sub New(ByVal Invoice As Invoice)
        Call Load(Invoice)
    End Sub
    Sub New(ByVal Invoices As List(Of Invoice))
        Call Load(Invoices)
    End Sub
    Sub New(ByVal EmployeeID As Integer, ByVal dtDate As DateTime, ByVal IncludePTO As Boolean)
        Call Load(EmployeeID, dtDate, IncludePTO)
    End Sub
    Sub New(ByVal ContactID As Integer, ByVal ProjectID As Integer, ByVal WorkCodeIDs As List(Of Integer))
        Call Load(ContactID, ProjectID, WorkCodeIDs)
    End Sub
    Sub New(ByVal ContactID As Integer, ByVal ProjectIDs As List(Of Integer), ByVal WorkCodeIDs As List(Of Integer), ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        Call Load(ContactID, ProjectIDs, WorkCodeIDs, StartDate, EndDate)
    End Sub


    Sub New(ByVal StartDate As DateTime, ByVal EndDate As DateTime, Optional ByVal InvoicedOnly As Boolean = False)
        Call Load(StartDate, EndDate, InvoicedOnly)
    End Sub

    Sub New(ByVal EmployeeID As Integer, ByVal ProjectID As Integer)
        Call Load(EmployeeID, ProjectID)
    End Sub
    Sub New(ByVal ID As Integer, ByVal idT As IDType)
        Call Load(ID, idT)
    End Sub
    Sub New(selector As System.Func(Of PelriNorDataContext, IQueryable(Of tblTimeCard)))
        Call Load(selector)
    End Sub

    Overloads Sub Load(ByVal loadType As Load_Type)
        Select Case loadType
            Case Load_Type.LoadAll
                ' client keeps the query so a refresh reruns it with the same captured
                ' arguments. Every Load overload sets client first, then clears the list and
                ' fills it from that query.
                Dim tcFunc = Function() As List(Of TimeCard)
                                 Return (From tc In db.tblTimeCards Select New TimeCard(tc)).ToList
                             End Function
                client = tcFunc
                Me.Clear()
                Me.AddRange(client.Invoke())
            ' An empty-list client keeps later refreshes empty as well, rather than reusing an
            ' earlier query.
            Case Else
                client = Function() New List(Of TimeCard)
                Me.Clear()
        End Select
    End Sub
    Overloads Sub Load(ByVal idList As List(Of Integer))
        ' The closure captures the idList object, so changes made to that list after this call
        ' alter what a refresh returns. An empty idList yields no cards.
        client = Function() (From tc In db.tblTimeCards
                               Where idList.Contains(tc.fldTimeCardID) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal ProjectID As Integer, ByVal Invoiced As Boolean)
        ' A null fldTimeCardInvoiced counts as False, so Invoiced = False also matches rows that
        ' never had the flag set.
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardProjectID = ProjectID AndAlso If(tc.fldTimeCardInvoiced, False) = Invoiced Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal EmployeeID As Integer)
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardEmployeeID = EmployeeID Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal EmployeeID As Integer, ByVal dtDate As DateTime)
        ' Only the date part is compared, so every card on that day matches whatever its time of
        ' day.
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardEmployeeID = EmployeeID AndAlso tc.fldTimeCardDate.Value.Date = dtDate.Date Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())

        ' This is the only overload that sorts after loading. A refresh through client returns
        ' query order unless sorted again.
        Me.Sort(New SortByDateTime)
    End Sub
    Overloads Sub Load(ByVal EmployeeID As Integer, ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        ' Both bounds are inclusive and compare full date-times, so an EndDate at midnight
        ' excludes cards later that same day.
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardEmployeeID = EmployeeID AndAlso
                                   tc.fldTimeCardDate >= StartDate AndAlso
                                   tc.fldTimeCardDate <= EndDate Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal BillingContactID As Integer, ByVal Invoiced As InvoicedType)
        ' Dont_Care and Include_Non_Billable skip the invoice test. Otherwise a null or zero
        ' invoice ID counts as not invoiced and must match the request. For example, Invoiced with
        ' InvoiceID 0 gives False = True and the row is dropped. The paid-time-off exclusion sits
        ' outside that OrElse group, so it applies to every InvoicedType, Include_Non_Billable
        ' included; a null work code is compared as 0.
        client = Function() (From tc In db.tblTimeCards
                               Join c In db.tblContacts On tc.fldTimeCardContactID Equals c.fldContactID
                               Where c.fldBillingContactID = BillingContactID AndAlso
                                   ((Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced)) AndAlso Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub

    'BillingContactID refers to dropshippers;
    'Maybe the original billing contact is inactive or hasn't had a reason to create an invoice for the project, but the dropshipper needed one;
    Overloads Sub Load(ByVal BillingContactID As Integer, ByVal employeeID As Integer, ByVal Invoiced As InvoicedType)
        ' Same invoice and paid-time-off rules as the single billing-contact overload, narrowed
        ' further to one employee.
        client = Function() (From tc In db.tblTimeCards
                               Join c In db.tblContacts On tc.fldTimeCardContactID Equals c.fldContactID
                               Where c.fldBillingContactID = BillingContactID AndAlso tc.fldTimeCardEmployeeID = employeeID AndAlso
                                   ((Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced)) AndAlso Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub

    Overloads Sub Load(ByVal BillingContactIDs As List(Of Integer), ByVal Invoiced As InvoicedType)
        ' A null billing contact is compared as 0, so a list containing 0 also picks up contacts
        ' with no billing contact. An empty list yields no cards.
        client = Function() (From tc In db.tblTimeCards
                               Join c In db.tblContacts On tc.fldTimeCardContactID Equals c.fldContactID
                               Where BillingContactIDs.Contains(If(c.fldBillingContactID, 0)) AndAlso
                                     ((Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced)) AndAlso Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub

    Overloads Sub Load(ByVal BillingContactID As Integer, ByVal Invoiced As InvoicedType, ByVal startDate As DateTime, ByVal endDate As DateTime)
        ' Same filter as the single billing-contact overload plus an inclusive full date-time
        ' range on fldTimeCardDate.
        client = Function() (From tc In db.tblTimeCards
                               Join c In db.tblContacts On tc.fldTimeCardContactID Equals c.fldContactID
                               Where c.fldBillingContactID = BillingContactID AndAlso
                                   ((Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced)) AndAlso Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))) AndAlso
                                   tc.fldTimeCardDate >= startDate AndAlso
                                   tc.fldTimeCardDate <= endDate Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
        ' This is the only Load overload that calls AddEventHandlers after filling the list.
        Call AddEventHandlers()
    End Sub
    Overloads Sub Load(ByVal Invoiced As InvoicedType)
        ' Unlike the overload that takes current, paid-time-off work codes are not excluded here.
        client = Function() (From tc In db.tblTimeCards
                               Where (Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced))
                               Select New TimeCard(tc)).ToList

        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal Invoiced As InvoicedType, current As Boolean)
        client = Function() (From tc In db.tblTimeCards
                               Where (Invoiced = InvoicedType.Dont_Care OrElse Invoiced = InvoicedType.Include_Non_Billable OrElse (If(tc.fldTimeCardInvoiceID, 0) <> 0) = (Invoiced = InvoicedType.Invoiced)) AndAlso Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))
                               Select New TimeCard(tc)).ToList

        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal Invoice As Invoice)
        ' Invoice.InvoiceID is read each time client runs, so a refresh follows that Invoice
        ' object's current ID.
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardInvoiceID = Invoice.InvoiceID Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal Invoices As List(Of Invoice))
        client = Function() (From tc In db.tblTimeCards
                               Where Invoices.Select(Function(inv) inv.InvoiceID).Contains(If(tc.fldTimeCardInvoiceID, 0)) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal EmployeeID As Integer, ByVal dtDate As DateTime, ByVal IncludePTO As Boolean)
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardEmployeeID = EmployeeID AndAlso
                                     tc.fldTimeCardDate.Value.Date = dtDate.Date AndAlso
                                     (IncludePTO OrElse Not db.valTblWorkCodes.Any(Function(w) w.fldWorkCodeID = If(tc.fldTimeCardWorkCodeID, 0) AndAlso If(w.fldPaidTimeOff, False))) Select New TimeCard(tc)).ToList

        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal ContactID As Integer, ByVal ProjectID As Integer, ByVal WorkCodeIDs As List(Of Integer))
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardContactID = ContactID AndAlso
                                     tc.fldTimeCardProjectID = ProjectID AndAlso
                                     WorkCodeIDs.Contains(If(tc.fldTimeCardWorkCodeID, 0)) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal ContactID As Integer, ByVal ProjectIDs As List(Of Integer), ByVal WorkCodeIDs As List(Of Integer), ByVal StartDate As DateTime, ByVal EndDate As DateTime)
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardContactID = ContactID AndAlso
                                     ProjectIDs.Contains(If(tc.fldTimeCardProjectID, 0)) AndAlso
                                     WorkCodeIDs.Contains(If(tc.fldTimeCardWorkCodeID, 0)) AndAlso
                                     tc.fldTimeCardDate >= StartDate AndAlso
                                     tc.fldTimeCardDate <= EndDate Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub


    Overloads Sub Load(ByVal StartDate As DateTime, ByVal EndDate As DateTime, Optional ByVal InvoicedOnly As Boolean = False)
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardDate >= StartDate AndAlso
                                     tc.fldTimeCardDate <= EndDate AndAlso
                                     (Not InvoicedOnly OrElse If(tc.fldTimeCardInvoiced, False)) Select New TimeCard(tc)).ToList

        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub


    Overloads Sub Load(ByVal EmployeeID As Integer, ByVal ProjectID As Integer)
        client = Function() (From tc In db.tblTimeCards
                               Where tc.fldTimeCardEmployeeID = EmployeeID AndAlso
                                     tc.fldTimeCardProjectID = ProjectID Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub

    Overloads Sub Load(ByVal ID As Integer, ByVal idT As IDType)
        client = Function() (From tc In db.tblTimeCards
                               Where If(idT = IDType.ContactID, tc.fldTimeCardContactID, If(idT = IDType.ProjectID, tc.fldTimeCardProjectID, If(idT = IDType.InvoiceID, tc.fldTimeCardInvoiceID,
                                     If(idT = IDType.WorkCodeID, tc.fldTimeCardWorkCodeID, If(idT = IDType.EmployeeID, tc.fldTimeCardEmployeeID, tc.LineItemID))))) = ID
                               Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub
    Overloads Sub Load(ByVal selector As System.Func(Of PelriNorDataContext, IQueryable(Of tblTimeCard)))
        ' The selector is called against db each time client runs, so a refresh rebuilds the query
        ' from scratch.
        client = Function() (From tc In selector(db) Select New TimeCard(tc)).ToList
        Me.Clear()
        Me.AddRange(client.Invoke())
    End Sub

    'adds a single timecard to an existing list of timecards.
    Private Sub AddTimeCard(ByRef tc As tblTimeCard)
        ' There is no duplicate check, unlike the public AddTimeCard(Integer).
        Dim tmpTC As New TimeCard(tc)
        Me.Add(tmpTC)
    End Sub

    Public Sub AddTimeCardsFromList(ByVal tcIDs As List(Of Integer))
        ' The query is deferred and runs when the loop enumerates it. IDs already in the list are
        ' added again because there is no duplicate check.
        Dim tcRes = From tc In db.tblTimeCards
                    Where tcIDs.Contains(tc.fldTimeCardID)
        For Each tmpTC In tcRes
            Dim tcmp As New TimeCard(tmpTC)
            Me.Add(tcmp)
        Next
    End Sub
    Public Overrides Function AddNew() As TimeCard
        ' The new card has no backing row passed in. It goes through Add so its events are wired
        ' like those of loaded cards.
        Dim tmpTC As New TimeCard
        Call Me.Add(tmpTC)
        Return tmpTC
    End Function

    Public Shadows Sub Add(ByVal tc As TimeCard)
        ' Handlers are attached after TimeCardAdded is raised, so events the card fires inside a
        ' TimeCardAdded subscriber are not seen by this list. Because this method shadows the base
        ' Add, callers holding a base-typed reference reach MyBase.Add and skip both the event and
        ' the wiring.
        MyBase.Add(tc)
        RaiseEvent TimeCardAdded(tc)
        AddHandler tc.ConflictDetected, AddressOf OnConflictDetected
        AddHandler tc.ZeroTimeDetected, AddressOf OnZeroTimeDetected
        AddHandler tc.ProjectTimeNeedsUpdated, AddressOf OnProjectDataNeedsUpdated
    End Sub

    Public Shadows Sub Remove(ByVal tc As TimeCard)
        ' Like Add, this runs only through a TimeCardManager-typed reference. Removing through the
        ' base type leaves the card's handlers subscribed to this list.
        MyBase.Remove(tc)
        RemoveHandler tc.ConflictDetected, AddressOf OnConflictDetected
        RemoveHandler tc.ZeroTimeDetected, AddressOf OnZeroTimeDetected
        RemoveHandler tc.ProjectTimeNeedsUpdated, AddressOf OnProjectDataNeedsUpdated
    End Sub

    Public Shadows Sub Remove(ByVal index As Integer)
        ' The item is looked up first so the handler cleanup in Remove(TimeCard) also runs for
        ' index-based removal.
        Me.Remove(Me.Item(index))
    End Sub

    Protected Overrides Function RemoveAll(ByVal match As System.Predicate(Of TimeCard)) As Integer
        ' match is called here and again by MyBase.RemoveAll. The predicate must give the same
        ' answer both times, or handlers can be detached from cards that stay, or left on cards
        ' that are removed.
        For Each tc In (From tmpCard In Me Where match(tmpCard))
            RemoveHandler tc.ConflictDetected, AddressOf OnConflictDetected
            RemoveHandler tc.ZeroTimeDetected, AddressOf OnZeroTimeDetected
            RemoveHandler tc.ProjectTimeNeedsUpdated, AddressOf OnProjectDataNeedsUpdated
        Next

        Return MyBase.RemoveAll(match)
    End Function


    Public Sub AddTimeCard(ByVal TimeCardID As Integer)
        ' Returns early when a card with this ID is already listed, so calling again with the same
        ' ID adds nothing.
        If Me.Any(Function(t) t.TimeCardID = TimeCardID) Then Exit Sub
        Dim tcRes = From x In db.tblTimeCards
                    Where x.fldTimeCardID = TimeCardID
        ' fldTimeCardID is matched by equality, so an unknown ID adds no card.
        For Each tmpTC In tcRes
            Dim tcmp As New TimeCard(tmpTC)
            Me.Add(tcmp)
        Next
    End Sub

End Class
