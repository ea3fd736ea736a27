Imports System.Data.Linq

Partial Public Class ToDoManager
    Inherits IRefreshableList(Of ToDo)


#Region " Constructors "
    Public Sub New(ContactID As Integer)
        MyBase.New()
        ' Must be set before Load, because the stored query reads it on its first run to skip
        ' RefreshDataContext and then sets it to False.
        initialLoad = True
        Load(ContactID)
        ' Re-sorts newest first with SortByToDoDate, replacing whatever order the query produced.
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(Completed As Boolean)
        MyBase.New()
        initialLoad = True
        Load(Completed)
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(id As Integer, idType As ID_Type)
        MyBase.New()
        initialLoad = True
        Load(id, idType)
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(ContactID As Integer, Completed As Boolean)
        MyBase.New()
        initialLoad = True
        Load(ContactID, Completed)
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(employeeID As Integer, startDate As Date, endDate As Date)
        MyBase.New()
        initialLoad = True
        Load(employeeID, startDate, endDate)
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(employeeIDs As List(Of Integer), startDate As Date, endDate As Date)
        MyBase.New()
        initialLoad = True
        Load(employeeIDs, startDate, endDate)
        Sort(New SortByToDoDate)
    End Sub
    Public Sub New(filter As Func(Of tblToDo, Boolean))
        MyBase.New()
        initialLoad = True
        Load(filter)
        Sort(New SortByToDoDate)
    End Sub

#End Region

    Private Sub CloneToDo(td As ToDo)
        Dim newTD As New ToDo, i As ToDoManager
        With newTD
            Select Case td.RecurUnit
                Case 3
                    .ToDoDate = td.ToDoDate.AddDays(td.RecurValue)
                    .ToDoTime = StealTime(td.ToDoDate, td.ToDoTime)
                    .ReminderDateTime = td.ReminderDateTime.AddDays(td.RecurValue)
                Case 5
                    .ToDoDate = td.ToDoDate.AddMonths(td.RecurValue)
                    .ToDoTime = StealTime(td.ToDoDate, td.ToDoTime)
                    .ReminderDateTime = td.ReminderDateTime.AddMonths(td.RecurValue)
                Case 4
                    ' Weeks become days, so RecurValue 2 moves the date forward 14 days.
                    .ToDoDate = td.ToDoDate.AddDays(td.RecurValue * 7)
                    .ToDoTime = StealTime(td.ToDoDate, td.ToDoTime)
                    .ReminderDateTime = td.ReminderDateTime.AddDays(td.RecurValue * 7)
                Case 1
                    Dim time As New Date(td.ToDoDate.Year, td.ToDoDate.Month, td.ToDoDate.Day, td.ToDoTime.Hour, td.ToDoTime.Minute, td.ToDoTime.Second)        'minutes take the date and the time together since we want it to roll over
                    .ToDoTime = time.AddMinutes(td.RecurValue)
                    .ToDoDate = time.AddMinutes(td.RecurValue)
                    .ReminderDateTime = td.ReminderDateTime.AddMinutes(td.RecurValue)
                Case 2
                    Dim time As New Date(td.ToDoDate.Year, td.ToDoDate.Month, td.ToDoDate.Day, td.ToDoTime.Hour, td.ToDoTime.Minute, td.ToDoTime.Second)   'same here hours take the date and time together
                    .ToDoTime = time.AddHours(td.RecurValue)
                    .ToDoDate = time.AddHours(td.RecurValue)
                    .ReminderDateTime = td.ReminderDateTime.AddHours(td.RecurValue)
            End Select

            .BudgetHours = td.BudgetHours
            .ContactID = td.ContactID
            .CreatedBy = td.CreatedBy
            ' The creator IDs belong to the current employee, while CreatedBy is copied from the
            ' original.
            .CreatedByID = GetEmployeeID()
            .CreatedDate = Date.Now
            .CreatedStaffID = GetEmployeeID()
            .CreatedTime = Date.Now
            .EmployeeID = td.EmployeeID
            .TypeID = td.TypeID
            .HistoryID = td.HistoryID
            .IsArchived = td.IsArchived
            .IsDeleted = td.IsDeleted
            .IsDirty = td.IsDirty
            .IsNew = td.IsNew
            .IsPrivate = td.IsPrivate
            .Maker = td.Maker
            .Notes = td.Notes
            .OutlookDirty = td.OutlookDirty
            .OutlookEntryID = td.OutlookEntryID
            .OutlookLastModified = td.OutlookLastModified
            .PhoneNumber = td.PhoneNumber
            .Priority = td.Priority
            .ProjectID = td.ProjectID
            .RecurOn = td.RecurOn
            .Recurring = td.Recurring
            .RecurUnit = td.RecurUnit
            .RecurValue = td.RecurValue
            .Popup = td.Popup
            .ReminderUnit = td.ReminderUnit
            .ReminderValue = td.ReminderValue
            ' Replaces the ReminderDateTime set in the Select Case with one worked out from the
            ' new date and time and the copied reminder unit and value.
            .ReminderDateTime = GetReminderDate(StealTime(.ToDoDate, .ToDoTime), .ReminderUnit, .ReminderValue)
            .ReminderOn = td.ReminderOn
            .ActivityUnit = td.ActivityUnit
            .ActivityValue = td.ActivityValue
            .ShowOnCalendar = td.ShowOnCalendar
            .IsAllDay = td.IsAllDay
            .Results = td.Results
            .SentToTimeCard = td.SentToTimeCard
            .StartTime = td.StartTime
            ' The clone starts open, even though the original is completed.
            .Completed = False
            .EditString = td.EditString
            .ToDoFor = td.ToDoFor
            .ToDoNew = td.ToDoNew

        End With

        Me.Add(newTD)
        ' Save(newTD) does not clone again, since newTD is not completed.
        Save(newTD)
        ' A nonzero RecurToDoID marks the original as already cloned, so the checks in both Save
        ' methods skip it next time.
        td.RecurToDoID = newTD.AppointmentID
        RaiseEvent RecurCalled(td)
        i = New ToDoManager(td.RecurToDoID, ToDoManager.ID_Type.ToDoID)  'use the saved version from the database instead of the entry from the clone for the recurring todo so that it updates the original properly
        If i IsNot Nothing AndAlso i.Count > 0 Then
            newTD.ToDoDate = i.Item(0).ToDoDate
            newTD.ToDoTime = i.Item(0).ToDoTime
            Save(newTD)
        End If
        ' When reached from Save(td), td still has HasChanged set, so this call saves it again;
        ' its nonzero RecurToDoID now stops a second clone.
        Save(td)
    End Sub
    ''' <summary>
    ''' Pairs a display name with the numeric recurrence code stored in RecurUnit.
    ''' </summary>
    Public Class RecurUnit
        Public Sub New(desc As String, value As Integer)
            Me.UnitDescription = desc
            Me.UnitID = value
        End Sub
        Public Property UnitDescription As String
        Public Property UnitID As Integer
    End Class
    ''' <summary>
    ''' The five recurrence codes that CloneToDo handles, in ascending order.
    ''' </summary>
    Public Class RecurUnitManager
        Inherits List(Of ToDoManager.RecurUnit)

        Public Sub New()
            MyBase.New()
            Me.Add(New ToDoManager.RecurUnit("Minutes", 1))
            Me.Add(New ToDoManager.RecurUnit("Hours", 2))
            Me.Add(New ToDoManager.RecurUnit("Days", 3))
            Me.Add(New ToDoManager.RecurUnit("Weeks", 4))
            Me.Add(New ToDoManager.RecurUnit("Months", 5))
        End Sub
    End Class

    ''' <summary>
    ''' Orders items newest first by date and time; on equal date and time, the higher Identity
    ''' comes first.
    ''' </summary>
    Public Class SortByToDoDate
        Implements IComparer(Of ToDo)

        Public Function Compare(x As ToDo, y As ToDo) As Integer Implements IComparer(Of ToDo).Compare
            ' A Nothing item ranks before any real item; this case is not negated, unlike the date
            ' comparison.
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    ' Identity is negated too, so with identical date and time, Identity 9 sorts
                    ' before Identity 4.
                    If x.ToDoDate = y.ToDoDate And x.ToDoTime = y.ToDoTime Then
                        Return x.Identity.CompareTo(y.Identity) * -1
                    Else
                        Return x.ToDoDate.AddHours(x.ToDoTime.Hour).AddMinutes(x.ToDoTime.Minute).CompareTo(y.ToDoDate.AddHours(y.ToDoTime.Hour).AddMinutes(y.ToDoTime.Minute)) * -1
                    End If
                End If
            End If
        End Function
    End Class

#Region " Load "
    ''' <summary>
    ''' A ContactID of -1 gives an empty list without querying the database.
    ''' </summary>
    Public Overloads Sub Load(ContactID As Integer)
        loadFunction = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           If ContactID = -1 Then Return New List(Of ToDo)

                           Return (From x In db.tblToDos
                                   Where x.fldToDoContactID = ContactID
                                   Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                   Select New ToDo(x)).ToList
                       End Function

        ' Clear then AddRange runs the stored query at once, so the list holds only this query's
        ' rows.
        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub
    Public Overloads Sub Load(Completed As Boolean)
        If (My.SuperAdmin Or My.SuperUser) Then
            ' True applies no completion filter and loads every item; False loads only open items,
            ' with a null completed flag counted as open.
            If Completed Then
                loadFunction = Function()
                                   If Not initialLoad Then RefreshDataContext()
                                   initialLoad = False
                                   Return (From x In db.tblToDos
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               End Function
            Else
                loadFunction = Function()
                                   If Not initialLoad Then RefreshDataContext()
                                   initialLoad = False
                                   Return (From x In db.tblToDos
                                           Where x.fldToDoCompleted.GetValueOrDefault(False) = Completed
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               End Function
            End If
        Else
            If Completed Then
                loadFunction = Function()
                                   If Not initialLoad Then RefreshDataContext()
                                   initialLoad = False
                                   Return (From x In db.tblToDos
                                           Join c In db.tblContacts On x.fldToDoContactID Equals c.fldContactID
                                           Where c.fldCompanyID.GetValueOrDefault(0) = My.CompanyID
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               End Function
            Else
                loadFunction = Function()
                                   If Not initialLoad Then RefreshDataContext()
                                   initialLoad = False
                                   Return (From x In db.tblToDos
                                           Join c In db.tblContacts On x.fldToDoContactID Equals c.fldContactID
                                           Where (x.fldToDoCompleted.GetValueOrDefault(False) = Completed And c.fldCompanyID.GetValueOrDefault(0) = My.CompanyID)
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               End Function
            End If
        End If

        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub
    Public Overloads Sub Load(id As Integer, idType As ID_Type)
        loadFunction = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           ' idType and id are captured by the lambda and read again each time the
                           ' stored query runs.
                           Select Case idType
                               Case ID_Type.ContactID
                                   Return (From x In db.tblToDos
                                           Where x.fldToDoContactID = id
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               Case ID_Type.EmployeeID
                                   Return (From x In db.tblToDos
                                           Where x.fldToDoEmployeeID = id
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               Case ID_Type.ProjectID
                                   Return (From x In db.tblToDos
                                           Where x.fldToDoProjectID = id
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                               Case Else
                                   Return (From x In db.tblToDos
                                           Where x.fldToDoID = id
                                           Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                           Select New ToDo(x)).ToList
                           End Select
                       End Function


        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub
    Public Overloads Sub Load(ContactID As Integer, Completed As Boolean)
        ' True loads all of the contact's items; False keeps items whose completed flag is False
        ' or null.
        If Completed Then
            loadFunction = Function()
                               If Not initialLoad Then RefreshDataContext()
                               initialLoad = False
                               Return (From x In db.tblToDos
                                       Where x.fldToDoContactID = ContactID
                                       Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                       Select New ToDo(x)).ToList
                           End Function
        Else
            loadFunction = Function()
                               If Not initialLoad Then RefreshDataContext()
                               initialLoad = False
                               Return (From x In db.tblToDos
                                       Where x.fldToDoContactID = ContactID And (x.fldToDoCompleted = False Or x.fldToDoCompleted Is Nothing)
                                       Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                       Select New ToDo(x)).ToList
                           End Function
        End If

        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub
    Public Overloads Sub Load(employeeID As Integer, startDate As Date, endDate As Date)

        loadFunction = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           ' Both dates are inclusive. A null employee counts as 0, so employeeID
                           ' 0 matches unassigned rows, and a null date is replaced by
                           ' Utility.NullDate before the compare.
                           Return (From x In db.tblToDos
                                   Where x.fldToDoEmployeeID.GetValueOrDefault(0) = employeeID And
                                       x.fldToDoDate.GetValueOrDefault(Utility.NullDate) >= startDate And
                                       x.fldToDoDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                   Order By x.fldToDoTime Descending
                                   Select New ToDo(x)).ToList
                       End Function

        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub
    Public Overloads Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
        loadFunction = Function()
                           If Not initialLoad Then RefreshDataContext()
                           initialLoad = False
                           Return (From x In db.tblToDos
                                   Where EmployeeIDs.Contains(x.fldToDoEmployeeID.GetValueOrDefault(0)) And
                                           x.fldToDoDate.GetValueOrDefault(Utility.NullDate) >= startDate And
                                           x.fldToDoDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                   Order By x.fldToDoTime Descending
                                   Select New ToDo(x)).ToList
                       End Function

        Me.Clear()
        Me.AddRange(loadFunction())
    End Sub

    Public Overloads Sub Load(filter As Func(Of tblToDo, Boolean))
        Me.Clear()

        ' The refresh happens here, once, and not inside the stored query, so running loadFunction
        ' again later does not refresh the context.
        If Not MyBase.initialLoad Then RefreshDataContext()
        MyBase.initialLoad = False

        ' filter is a Func, not an Expression, so the Enumerable Where is used: every tblToDos row
        ' is read and then filtered in memory.
        loadFunction = Function() (From x As tblToDo In db.tblToDos.Where(filter)
                                   Select New ToDo(x)).ToList()

        Dim eb As List(Of ToDo) = loadFunction().ToList()
        ' Orders by BeginTime, but the constructor then sorts again with SortByToDoDate.
        Me.AddRange(From x As ToDo In eb Order By x.BeginTime)

    End Sub

#End Region

    ''' <summary>
    ''' Looks in the loaded list first, then in the database; a row found there is wrapped, added to
    ''' the list and returned. Returns Nothing when neither has the ID.
    ''' </summary>
    Public Shadows Function [Get](ToDoID As Integer) As ToDo
        Dim td As ToDo = (From x In Me Where x.AppointmentID = ToDoID).FirstOrDefault
        If td Is Nothing Then
            Dim tbl As tblToDo = (From x In db.tblToDos Where x.fldToDoID = ToDoID).FirstOrDefault
            If tbl IsNot Nothing Then
                td = New ToDo(tbl)
                Add(td)
            End If
        End If

        Return td
    End Function


    ''' <summary>
    ''' The item exists only in memory until a Save queues its insert, because its AppointmentID is
    ''' still 0.
    ''' </summary>
    Public Overrides Function AddNew() As ToDo
        Dim x As New ToDo
        Me.Add(x)
        Return x
    End Function

    ''' <summary>
    ''' Works in two submits. The first inserts new rows so that they get IDs; the second stores the
    ''' modifier stamps. After that, events are raised and flags cleared, and clones are made last.
    ''' </summary>
    Public Overrides Sub Save()
        Dim e As Integer, recurList As New List(Of ToDo)
        For Each x In Me
            If x.HasChanged Then
                If x.AppointmentID = 0 Then
                    db.tblToDos.InsertOnSubmit(x.ToDoTable)
                End If
            End If
        Next

        ' Inserts are submitted before activity events are created, so those events see the saved
        ' item's ID.
        SubmitChanges(db)

        e = GetEmployeeID()
        For Each x In Me
            If x.HasChanged Then
                x.ModifiedBy = e
                x.ModifiedDate = Date.Now

                ' x.HasChanged is already True inside this block, so the test comes down to
                ' whether the item is completed.
                If x.HasChanged And Not x.Completed Then
                    CreateActivityListEvent(x, False, Nothing)
                ElseIf x.Completed Then
                    CompleteActivityListEvent(x, False, Nothing)
                End If

                ' Only completed, recurring items not yet linked to a next occurrence are queued,
                ' so no item is cloned twice.
                If x.Completed AndAlso x.RecurToDoID = 0 AndAlso x.RecurOn = True Then
                    recurList.Add(x)
                End If
            End If
        Next

        SubmitChanges(db)

        For Each x In Me
            If x.HasChanged Then
                If x.IsNew Then
                    Me.RaiseAdded(x)
                Else
                    Me.RaiseModified(x)
                End If
                ' Flags are cleared before the cloning loop, so the CloneToDo call on each
                ' original runs with HasChanged cleared.
                x.HasChanged = False
            End If
        Next

        ' Clones are made only after every item has been saved and its flags reset.
        For Each x In recurList
            CloneToDo(x)
        Next

    End Sub

    ''' <summary>
    ''' Does nothing for an item with HasChanged False. The modifier is stamped before the one
    ''' submit, so a single round trip stores both the insert and the stamps.
    ''' </summary>
    Public Overrides Sub Save(td As ToDo)
        If td.HasChanged Then
            If td.AppointmentID = 0 Then
                db.tblToDos.InsertOnSubmit(td.ToDoTable)
            End If
            td.ModifiedBy = GetEmployeeID()
            td.ModifiedDate = Date.Now

            SubmitChanges(db)

            If td.HasChanged And Not td.Completed Then
                CreateActivityListEvent(td, False, Nothing)
            ElseIf td.Completed Then
                CompleteActivityListEvent(td, False, Nothing)
            End If

            ' CloneToDo runs before HasChanged is cleared, so its closing Save of td runs this
            ' method again; the nonzero RecurToDoID then prevents another clone.
            If td.Completed AndAlso td.RecurToDoID = 0 AndAlso td.RecurOn = True Then
                CloneToDo(td)
            End If

            If td.IsNew Then
                Me.RaiseAdded(td)
            Else
                Me.RaiseModified(td)
            End If
            If td.HasChanged Then
                td.HasChanged = False
            End If
        End If

    End Sub

    Public Overrides Sub Delete(td As ToDo)
        ' The activity list event is removed even for an item that was never saved.
        DeleteActivityListEvent(td, False, Nothing)
        ' Only saved items have rows to delete. Document links with event type 2 are removed and
        ' other items' RecurToDoID links to this one are reset to 0 before the row itself is
        ' deleted.
        If td.AppointmentID <> 0 Then    'todo has been saved before
            Me.RaiseDeleted(td)

            Dim strSQL As String
            strSQL = "DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = 2 AND fldEventID = " & td.AppointmentID
            RunSQL(strSQL)

            'remove recurring relationships
            strSQL = "UPDATE tblToDos SET RecurToDoID = 0 WHERE RecurToDoID = " & td.AppointmentID
            RunSQL(strSQL)

            db.tblToDos.DeleteOnSubmit(td.ToDoTable)

            SubmitChanges(db)

        End If

        ' Unsaved items are only dropped from the list.
        If Me.Contains(td) Then
            MyBase.Remove(td)
        End If
    End Sub

    ''' <summary>
    ''' An ID not in the list is loaded from the database and added; an ID in the list has its row
    ''' reloaded in place.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim x As ToDo = (From y In Me Where y.AppointmentID = itemID).FirstOrDefault
        If x Is Nothing Then
            Dim y As tblToDo = (From z In db.tblToDos Where z.fldToDoID = itemID).FirstOrDefault
            If y IsNot Nothing Then
                MyBase.Add(New ToDo(y))
            End If
        Else
            RefreshItem(x)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As ToDo)
        If itm IsNot Nothing Then
            ' OverwriteCurrentValues replaces any unsaved edits on the row with database values,
            ' so HasChanged is then cleared.
            db.Refresh(RefreshMode.OverwriteCurrentValues, itm.ToDoTable)
            itm.HasChanged = False
        End If
    End Sub

    Public Overloads Sub ValidateActivityListSettings()
        'old data may not have reminders set.  This code will go through and set up reminders, as they affect some features of the app like reminder notices and the activity list
        Dim o = From x In Me
                Where x.Completed = False
                Select x

        For Each x In o
            If x.ReminderOn = True Then
                ' A unit and value both at 1 or lower count as unset and are replaced with unit 3
                ' and value 15.
                If x.ReminderUnit <= 1 AndAlso x.ReminderValue <= 1 Then
                    x.ReminderUnit = 3
                    x.ReminderValue = 15
                End If
                x.ReminderDateTime = GetReminderDate(x.ToDoDate, x.ReminderUnit, x.ReminderValue)
            End If
        Next

        ' Saves the whole list, so the changed reminder fields are written and activity events are
        ' updated.
        Save()
    End Sub

    ''' <summary>
    ''' Changes only a display flag on each loaded item; nothing is saved.
    ''' </summary>
    Public Sub SetShowInitials(show As Boolean)
        For Each x As ToDo In Me
            x.ShowInitialsOnDisplay = show
        Next
    End Sub

End Class
