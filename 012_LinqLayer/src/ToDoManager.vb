Imports System.Data.Linq
Imports System.Linq.Expressions

Partial Public Class ToDoManager
       Inherits IRefreshableList(Of ToDo)

       ''' <summary>
       ''' Raised by CloneToDo with the original item once its successor has been saved and
       ''' td.RecurToDoID holds the successor's AppointmentID.
       ''' </summary>
       Public Event RecurCalled(ByVal td As ToDo)

       ''' <summary>
       ''' A fixed list of five recurrence units. Their UnitID values 1 to 5 are the same numbers
       ''' CloneToDo switches on: 1 minutes, 2 hours, 3 days, 4 weeks, 5 months.
       ''' </summary>
       Public Class RecurUnitManager
           Inherits List(Of RecurUnit)
           Public Sub New()
               MyBase.New()

               Add(New RecurUnit("Minutes", 1))
               Add(New RecurUnit("Hours", 2))
               Add(New RecurUnit("Days", 3))
               Add(New RecurUnit("Weeks", 4))
               Add(New RecurUnit("Months", 5))
           End Sub
       End Class

       ''' <summary>
       ''' Pairs display text with the numeric unit id that CloneToDo matches against td.RecurUnit.
       ''' </summary>
       Public Class RecurUnit
           Private _UnitDescription As String
           Private _UnitID As Integer

           Public Sub New(ByVal desc As String, ByVal value As Integer)
               MyBase.New()

               UnitDescription = desc
               UnitID = value
           End Sub


           Public Property UnitDescription() As String
               Get
                   Return _UnitDescription
               End Get

               Set(ByVal Value As String)
                   _UnitDescription = Value
               End Set
           End Property
           Public Property UnitID() As Integer
               Get
                   Return _UnitID
               End Get
               Set(ByVal Value As Integer)
                   _UnitID = Value
               End Set
           End Property
       End Class

       ''' <summary>
       ''' True until the first loadFunction run. Every later run calls RefreshDataContext before
       ''' querying, whichever overload stored the closure.
       ''' </summary>
       Private initialLoad As Boolean = True
       ''' <summary>
       ''' Holds the most recent query closure, with the arguments of the Load call that built it
       ''' captured inside.
       ''' </summary>
       Private loadFunction As Func(Of List(Of ToDo))

       ''' <summary>
       ''' Merges query results into this list without clearing it. A row whose fldToDoID is not yet
       ''' present is wrapped and appended. A row already present is answered with the existing
       ''' instance, so the returned list shares objects with the manager. applyAfterCompile may
       ''' compose further operators onto the compiled query's result before it is enumerated.
       ''' </summary>
       Public Function LoadQuery(ByVal query As Expression(Of Func(Of PelriNorDataContext, IQueryable(Of tblToDo))),
                                 Optional ByVal applyAfterCompile As Func(Of IQueryable(Of tblToDo), IQueryable(Of tblToDo)) = Nothing,
                                 Optional ByVal options As DataLoadOptions = Nothing) As IList(Of LinqLayer.ToDo)
           Dim actionItems As New List(Of LinqLayer.ToDo)

           If applyAfterCompile Is Nothing Then
               ' With no post-step supplied, the identity function leaves the compiled query's
               ' result unchanged.
               applyAfterCompile = Function(x) x
           End If

           ' Deferred loading is switched off before any load options are applied.
           If db.DeferredLoadingEnabled Then
               db.DeferredLoadingEnabled = False
           End If
           ' DataContext.LoadOptions cannot be set once the context has run a query. That failure
           ' is logged through Utility.HandleExceptionXML and the query then runs without the
           ' options.
           Try
               If options IsNot Nothing Then
                   db.LoadOptions = options
               End If
           Catch ex As Exception
               Utility.HandleExceptionXML(ex)
           End Try

           ' The expression is compiled again on every call; nothing caches it.
           Dim compiledQuery As Func(Of PelriNorDataContext, IQueryable(Of tblToDo)) = System.Data.Linq.CompiledQuery.Compile(query)

           For Each itemFromDB As tblToDo In applyAfterCompile(compiledQuery(db))
               ' Lookup is by the row id through the base list's ContainsKey and
               ' FirstOrDefault(id). Because of this, a repeated call does not duplicate entries.
               If Not ContainsKey(itemFromDB.fldToDoID) Then
                   Dim itm As New ToDo(itemFromDB)
                   Me.Add(itm)
                   actionItems.Add(itm)
               Else
                   actionItems.Add(FirstOrDefault(itemFromDB.fldToDoID))
               End If
           Next

           Return (actionItems)
       End Function

	''' <summary>
	''' Creates an empty list and runs no query.
	''' </summary>
	Public Sub New()
		MyBase.New
	End Sub

	''' <summary>
	''' Each constructor below follows the same order: load, then Sort. The SQL ordering is replaced
	''' by SortByToDoDate, which combines the date with the hour and minute of the time.
	''' </summary>
	Public Sub New(ByVal ContactID As Integer)
		MyBase.New
		Load(ContactID)
		Sort(New SortByToDoDate())
	End Sub

	Public Sub New(ByVal Completed As Boolean)
		MyBase.New
		Load(Completed)
		Sort(New SortByToDoDate())
	End Sub

	Public Sub New(ByVal id As Integer, idType As ID_Type)
		MyBase.New
		Load(id, idType)
		Sort(New SortByToDoDate())
	End Sub

	Public Sub New(ByVal ContactID As Integer, ByVal Completed As Boolean)
		MyBase.New
		Load(ContactID, Completed)
		Sort(New SortByToDoDate())
	End Sub

	Public Sub New(ByVal employeeID As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime)
		MyBase.New
		Load(employeeID, startDate, endDate)
		Sort(New SortByToDoDate())
	End Sub
       Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As DateTime, ByVal endDate As DateTime)
           MyBase.New
           Load(employeeIDs, startDate, endDate)
           Sort(New SortByToDoDate())
       End Sub

       ''' <summary>
       ''' This overload orders by BeginTime while loading, but the Sort call then re-orders by date
       ''' and time.
       ''' </summary>
       Public Sub New(filter As Func(Of tblToDo, Boolean))
           MyBase.New
           Load(filter)
           Sort(New SortByToDoDate())
       End Sub
       Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal completedStartDateRange As DateTime, ByVal completedEndDateRange As DateTime, completed As Boolean)
           MyBase.New
           Load(employeeIDs, completedStartDateRange, completedEndDateRange, completed)
           Sort(New SortByToDoDate())
       End Sub

	Class SortByToDoDate
		Implements IComparer(Of ToDo)

		Public Function Compare(ByVal x As ToDo, ByVal y As ToDo) As Integer Implements IComparer(Of ToDo).Compare

			' Comparing null with non-null returns -1, so null entries end up at the start of the
			' sorted list.
			If (x Is Nothing) Then
				If (y Is Nothing) Then
					Return (0)
				Else
					Return (-1)
				End If
			End If

			If (y Is Nothing) Then
				Return (1)
			End If

			' When both date and time are equal, the tie is broken by Identity, negated so that
			' the larger Identity comes first. Times that differ only in seconds fail this test,
			' yet compare equal below because seconds are dropped.
			If (x.ToDoDate = y.ToDoDate And x.ToDoTime = y.ToDoTime) Then
				Return (x.Identity.CompareTo(y.Identity) * -1)
			End If

			Dim dt1 As DateTime = x.ToDoDate
			dt1 = dt1.AddHours(x.ToDoTime.Hour).AddMinutes(x.ToDoTime.Minute)

			Dim dt2 As DateTime = y.ToDoDate
			dt2 = dt2.AddHours(y.ToDoTime.Hour).AddMinutes(y.ToDoTime.Minute)

			Return (dt1.CompareTo(dt2) * -1)
		End Function

	End Class

	''' <summary>
	''' Loads all items for one contact. The test `x.fldToDoContactID = ContactID` yields Nothing
	''' for rows with a null contact, and If(..., False) excludes those rows.
	''' </summary>
	Public Overloads Sub Load(ByVal ContactID As Integer)
		loadFunction = Function()
					   If initialLoad <> True Then
						   RefreshDataContext()
					   End If

					   initialLoad = False

					   ' -1 produces an empty list, but only after the refresh and the initialLoad
					   ' update have already happened.
					   If ContactID = -1 Then
						   Return (New List(Of ToDo))
					   End If

                          Return (From x In db.tblToDos
                                  Where If(x.fldToDoContactID = ContactID, False)
                                  Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                  Select New ToDo(x)).ToList()


                      End Function

		' Clear comes before AddRange, so the list holds only this query's rows and is not merged
		' with earlier ones.
		Me.Clear()
		Me.AddRange(loadFunction())

	End Sub

	''' <summary>
	''' SuperAdmin and SuperUser see rows from every company; other users see only items joined to a
	''' contact whose company matches CompanyID. Completed=True applies no completion filter and
	''' returns every item. False returns only incomplete items, with a null completion flag
	''' counting as incomplete.
	''' </summary>
	Public Overloads Sub Load(ByVal Completed As Boolean)

		If (LinqLayer.OTMy.MyNamespace.SuperAdmin Or LinqLayer.OTMy.MyNamespace.SuperUser) Then
			If (Completed) Then
				loadFunction = Function()
							   If initialLoad <> True Then
								   RefreshDataContext()
							   End If

							   initialLoad = False

                                  Return (From x In db.tblToDos
                                          Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                          Select New ToDo(x)).ToList()


                              End Function
			Else
				loadFunction = Function()
							   If initialLoad <> True Then
								   RefreshDataContext()
							   End If

							   initialLoad = False

                                  Return (From x In db.tblToDos
                                          Where x.fldToDoCompleted.GetValueOrDefault(False) = Completed
                                          Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                          Select New ToDo(x)).ToList()

						   End Function
			End If
		Else
			If (Completed) Then
				loadFunction = Function()
							   If initialLoad <> True Then
								   RefreshDataContext()
							   End If

							   initialLoad = False

                                  Return (From x In db.tblToDos Join c In db.tblContacts On x.fldToDoContactID Equals c.fldContactID
                                          Where c.fldCompanyID.GetValueOrDefault(0) = LinqLayer.OTMy.MyNamespace.CompanyID
                                          Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                          Select New ToDo(x)).ToList()
						   End Function
			Else
				loadFunction = Function()
							   If initialLoad <> True Then
								   RefreshDataContext()
							   End If

							   initialLoad = False

                                  Return (From x In db.tblToDos Join c In db.tblContacts On x.fldToDoContactID Equals c.fldContactID
                                          Where x.fldToDoCompleted.GetValueOrDefault(False) = Completed And
                                                c.fldCompanyID.GetValueOrDefault(0) = LinqLayer.OTMy.MyNamespace.CompanyID
                                          Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                          Select New ToDo(x)).ToList()

						   End Function
			End If
		End If
		Me.Clear()
		Me.AddRange(loadFunction())

	End Sub


	Public Overloads Sub Load(ByVal id As Integer, idType As ID_Type)
               loadFunction = Function()
                               If initialLoad <> True Then
                                   RefreshDataContext()
                               End If

                               initialLoad = False

                               Select Case idType
                                   Case ID_Type.ContactID
                                       Return (From x In db.tblToDos
                                               Where If(x.fldToDoContactID = id, False)
                                               Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                               Select New ToDo(x)).ToList()
                                   Case ID_Type.EmployeeID
                                       Return (From x In db.tblToDos
                                               Where If(x.fldToDoEmployeeID = id, False)
                                               Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                               Select New ToDo(x)).ToList()
                                   Case ID_Type.ProjectID
                                       Return (From x In db.tblToDos
                                               Where If(x.fldToDoProjectID = id, False)
                                               Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                               Select New ToDo(x)).ToList()
                                   Case Else
                                       Return (From x In db.tblToDos
                                               Where x.fldToDoID = id
                                               Order By x.fldToDoDate Descending, x.fldToDoTime Descending
                                               Select New ToDo(x)).ToList()
                               End Select

                           End Function

		Me.Clear()
		Me.AddRange(loadFunction())

	End Sub

       ''' <summary>
       ''' As in Load(Completed), True returns every item for the contact regardless of completion.
       ''' False keeps rows whose completion flag is False or null.
       ''' </summary>
       Public Overloads Sub Load(ByVal ContactID As Integer, ByVal Completed As Boolean)
               If (Completed) Then
                   loadFunction = Function()
                              If initialLoad <> True Then
                                  RefreshDataContext()
                              End If

                              initialLoad = False

                              Return (From c In db.tblToDos
                                      Where If(c.fldToDoContactID = ContactID, False)
                                      Order By c.fldToDoDate Descending, c.fldToDoTime Descending
                                      Select New ToDo(c)).ToList()

                          End Function
               Else
                   loadFunction = Function()
                              If initialLoad <> True Then
                                  RefreshDataContext()
                              End If

                              initialLoad = False

                              Return (From c In db.tblToDos
                                      Where If(c.fldToDoContactID = ContactID And (c.fldToDoCompleted = False Or c.fldToDoCompleted Is Nothing), False)
                                      Order By c.fldToDoDate Descending, c.fldToDoTime Descending
                                      Select New ToDo(c)).ToList()
                          End Function
               End If
           Me.Clear()
           Me.AddRange(loadFunction())

       End Sub

       ''' <summary>
       ''' The date range is inclusive at both ends, and a null date is replaced by Utility.NullDate
       ''' before comparing. A null employee id becomes 0, so employeeID 0 matches unassigned rows.
       ''' Results are ordered by time only, not date.
       ''' </summary>
       Public Overloads Sub Load(ByVal employeeID As Integer, startDate As DateTime, endDate As DateTime)
               loadFunction = Function()
                          If initialLoad <> True Then
                              RefreshDataContext()
                          End If

                          initialLoad = False

                          Return (From c In db.tblToDos
                                  Where c.fldToDoEmployeeID.GetValueOrDefault(0) = employeeID And c.fldToDoDate.GetValueOrDefault(Utility.NullDate) >= startDate And c.fldToDoDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                  Order By c.fldToDoTime Descending
                                  Select New ToDo(c)).ToList()

                      End Function

           Me.Clear()
           Me.AddRange(loadFunction())

       End Sub
       ''' <summary>
       ''' EmployeeIDs.Contains becomes a SQL IN test. A null employee id is compared as 0, so
       ''' putting 0 in the list also matches unassigned items.
       ''' </summary>
       Public Overloads Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal startDate As DateTime, ByVal endDate As DateTime)
               loadFunction = Function()
                          If Not initialLoad Then
                              RefreshDataContext()
                          End If

                          initialLoad = False
                          Return (From td In db.tblToDos
                                   Where EmployeeIDs.Contains(If(td.fldToDoEmployeeID, 0)) _
                                           And td.fldToDoDate.GetValueOrDefault(Utility.NullDate) >= startDate And td.fldToDoDate.GetValueOrDefault(Utility.NullDate) <= endDate
                                  Order By td.fldToDoTime Descending
                                  Select New ToDo(td)).ToList()


                      End Function

           Me.Clear()
           Me.AddRange(loadFunction())

       End Sub
       ''' <summary>
       ''' Unlike the other overloads, the refresh and the initialLoad update happen here rather
       ''' than inside the closure, so re-running loadFunction later does no refresh. Because filter
       ''' is a Func and not an Expression, Where binds to the in-memory Enumerable version: every
       ''' tblToDo row is fetched and the filter runs client-side.
       ''' </summary>
       Public Overloads Sub Load(filter As Func(Of tblToDo, Boolean))

           Me.Clear()

           If Not Me.initialLoad Then
               RefreshDataContext()
           End If

           Me.initialLoad = False
           loadFunction = Function() db.tblToDos.Where(filter).Select(Function(x) New ToDo(x)).ToList
           Me.AddRange(From itm In loadFunction().ToList Order By itm.BeginTime)

       End Sub
       ''' <summary>
       ''' Filters on the completion date and the completed flag. fldToDoCompleted = completed
       ''' yields Nothing for a null flag, and If(..., False) drops those rows. So with
       ''' completed=False, rows whose flag is null are excluded, unlike in the other overloads.
       ''' </summary>
       Public Overloads Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal completedStartDateRange As DateTime, ByVal completedEndDateRange As DateTime, completed As Boolean)
               loadFunction = Function()
                          If Not initialLoad Then
                              RefreshDataContext()
                          End If

                          initialLoad = False

                          Return (From td In db.tblToDos
                                       Where (If(EmployeeIDs.Contains(If(td.fldToDoEmployeeID, 0)) _
                                           And td.fldToDoDateCompleted.GetValueOrDefault(Utility.NullDate) >= completedStartDateRange And td.fldToDoDateCompleted.GetValueOrDefault(Utility.NullDate) <= completedEndDateRange _
                                           And td.fldToDoCompleted = completed, False))
                                  Order By td.fldToDoTime Descending
                                  Select New ToDo(td)).ToList()


                      End Function

           Me.Clear()
           Me.AddRange(loadFunction())

       End Sub

       ''' <summary>
       ''' Returns the cached item when present. Otherwise it reads the row, wraps it and appends it
       ''' to this list. It returns Nothing when the id exists nowhere.
       ''' </summary>
       Public Overloads Function [Get](ByVal ToDoID As Integer) As ToDo
           [Get] = Me.FirstOrDefault(ToDoID)

           If [Get] Is Nothing Then
               Dim dbItem As tblToDo = db.tblToDos.FirstOrDefault(Function(x) x.fldToDoID = ToDoID)

               If dbItem IsNot Nothing Then
                   [Get] = New ToDo(dbItem)
                   Me.Add([Get])
               End If
           End If

           Return [Get]
       End Function

	''' <summary>
	''' The new item lives only in memory until Save, which inserts it because its AppointmentID is
	''' 0.
	''' </summary>
	Public Overrides Function AddNew() As ToDo
		AddNew = New ToDo

		Add(AddNew)
	End Function

	''' <summary>
	''' Works in three passes over changed items. Pass one queues inserts and submits. Pass two
	''' stamps ModifiedBy and ModifiedDate, syncs activity-list events, collects recurring items to
	''' clone, and submits again. Pass three raises Added or Modified and clears HasChanged. Cloning
	''' is left until after all three passes; CloneToDo adds to this list and calls Save itself.
	''' </summary>
	Public Overrides Sub Save()
           Dim cloneList As New List(Of ToDo)

           For Each TD As ToDo In Me
				If (TD.HasChanged) Then
                   If (TD.AppointmentID = 0) Then
                       ' For API-originated items, the supplied created and modified dates replace
                       ' the defaults, but only when they were actually set, meaning they differ
                       ' from Utility.NullDate.
                       If (TD.IsOTApiRequest = True) Then
                           If (Not TD._otApiCreatedDate.Equals(Utility.NullDate)) Then
                               TD.CreatedDate = TD._otApiCreatedDate
                           End If
                           If (Not TD._otApiModifedDate.Equals(Utility.NullDate)) Then
                               TD.ModifiedDate = TD._otApiModifedDate
                           End If
                       End If
                       db.tblToDos.InsertOnSubmit(TD.ToDoTable)

                   End If

               End If

			Next

		Utility.SubmitChanges(db)

		Dim employeeID As Integer = Utility.GetEmployeeID()

		' This pass runs after the first submit, so newly inserted rows have already been written
		' when events are created for them.
		For Each TD As ToDo In Me
				If (TD.HasChanged) Then
                   TD.ModifiedBy = employeeID
                   If (TD.IsOTApiRequest = True) Then
                       If (Not TD._otApiCreatedDate.Equals(Utility.NullDate)) Then
                           TD.CreatedDate = TD._otApiCreatedDate
                       End If
                       If (Not TD._otApiModifedDate.Equals(Utility.NullDate)) Then
                           TD.ModifiedDate = TD._otApiModifedDate
                       End If
                   Else
                       TD.ModifiedDate = Now()
                   End If

                   ' HasChanged is already known to be True here, so in practice an incomplete
                   ' item gets its activity event created and a completed one gets it completed.
                   If (TD.HasChanged And Not TD.Completed) Then
						Utility.CreateActivityListEvent(TD, False, Nothing)
					ElseIf (TD.Completed) Then
						Utility.CompleteActivityListEvent(TD, False, Nothing)
					End If

                   If (TD.Completed) Then

                       ' RecurToDoID 0 means no successor has been made yet. Once CloneToDo sets
                       ' it, later saves of the same item do not clone it again.
                       If (TD.RecurToDoID = 0) Then
                           If (TD.RecurOn) Then
                               cloneList.Add(TD)
                           End If
                       End If
                   End If
               End If

		Next

		Utility.SubmitChanges(db)

		For Each TD As ToDo In Me
				If (TD.HasChanged) Then
					If (TD.IsNew) Then
						RaiseAdded(TD)
					Else
						RaiseModified(TD)
					End If
					TD.HasChanged = False
				End If
			Next

           ' Each collected item gets its next occurrence. CloneToDo then saves both the new item
           ' and the original, whose RecurToDoID is now set.
           For Each td In cloneList
               CloneToDo(td)

           Next

       End Sub

	''' <summary>
	''' Saves a single changed item with one submit, then syncs its activity event and clones it if
	''' it is completed, recurring and has no successor. CloneToDo ends by calling Save(td) again.
	''' That nested call raises Modified and clears HasChanged before this call raises its own
	''' event.
	''' </summary>
	Public Overrides Sub Save(ByVal td As ToDo)
			If (td.HasChanged) Then
				If (td.AppointmentID = 0) Then
                   If (td.IsOTApiRequest = True) Then
                       If (Not td._otApiCreatedDate.Equals(Utility.NullDate)) Then
                           td.CreatedDate = td._otApiCreatedDate
                       End If
                   End If

                   db.tblToDos.InsertOnSubmit(td.ToDoTable)

               End If

               td.ModifiedBy = Utility.GetEmployeeID()
               If (td.IsOTApiRequest = True) Then
                   If (Not td._otApiModifedDate.Equals(Utility.NullDate)) Then
                       td.ModifiedDate = td._otApiModifedDate
                   End If
               Else
                   td.ModifiedDate = Now()
               End If

               Utility.SubmitChanges(db)

				If (td.HasChanged And Not td.Completed) Then
					Utility.CreateActivityListEvent(td, False, Nothing)
				ElseIf (td.Completed) Then
					Utility.CompleteActivityListEvent(td, False, Nothing)
				End If

				If (td.Completed) Then
					If (td.RecurToDoID = 0) Then
						If (td.RecurOn) Then
							CloneToDo(td)
						End If
					End If
				End If

			If td.IsNew Then
				RaiseAdded(td)
			Else
				RaiseModified(td)
			End If
			' This End If closes the HasChanged check, so an unchanged item passed in is neither
			' saved nor reported.
			If (td.HasChanged) Then td.HasChanged = False
			End If

	End Sub

		''' <summary>
		''' The activity event is always removed. Database work and RaiseDeleted happen only for
		''' items that were saved, meaning their AppointmentID is not 0. The in-memory entry is
		''' dropped either way.
		''' </summary>
		Public Overrides Sub Delete(ByVal td As ToDo)
			Utility.DeleteActivityListEvent(td, False, Nothing)

			If (td.AppointmentID <> 0) Then
				RaiseDeleted(td)

					' Removes document links stored under event type 2 for this item. It also
					' detaches any successor whose RecurToDoID points at the deleted item by
					' setting that field to 0.
					Utility.RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 2L & " AND fldEventID = " & td.AppointmentID)
					Utility.RunSQL("UPDATE tblToDos SET RecurToDoID = 0 WHERE RecurToDoID = " & td.AppointmentID)

					db.tblToDos.DeleteOnSubmit(td.ToDoTable)
					Utility.SubmitChanges(db)
			End If

			If Contains(td) Then Remove(td)
		End Sub

       ''' <summary>
       ''' A cached item is refreshed in place. Otherwise the row is read and appended; an id with
       ''' no row changes nothing.
       ''' </summary>
       Public Overrides Sub RefreshItem(ByVal itemID As Integer)
           Dim itm As ToDo = FirstOrDefault(itemID)

           If itm Is Nothing Then
               Dim dbItem As tblToDo = db.tblToDos.FirstOrDefault(Function(x) x.fldToDoID = itemID)

               If dbItem IsNot Nothing Then
                   Me.Add(New ToDo(dbItem))
               End If
           Else
               RefreshItem(itm)
           End If
       End Sub

       Public Overrides Sub RefreshItem(ByVal itm As ToDo)
           If itm IsNot Nothing Then
               ' OverwriteCurrentValues discards unsaved local edits, which is why HasChanged is
               ' reset afterwards.
               db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.ToDoTable)
               itm.HasChanged = False
           End If
       End Sub

	Private Sub CloneToDo(ByVal td As ToDo)
		Dim newToDo As New ToDo
		Dim newTD As ToDoManager

		With newToDo
			Select Case (td.RecurUnit)
				Case Is = 3
					.ToDoDate = td.ToDoDate.AddDays(td.RecurValue)
					.ToDoTime = Utility.StealTime(td.ToDoDate, td.ToDoTime)
					.ReminderDateTime = td.ReminderDateTime.AddDays(td.RecurValue)

				Case Is = 5
					.ToDoDate = td.ToDoDate.AddMonths(td.RecurValue)
					.ToDoTime = Utility.StealTime(td.ToDoDate, td.ToDoTime)
					.ReminderDateTime = td.ReminderDateTime.AddMonths(td.RecurValue)

				Case Is = 4
					.ToDoDate = td.ToDoDate.AddDays(td.RecurValue * 7)
					.ToDoTime = Utility.StealTime(td.ToDoDate, td.ToDoTime)
					.ReminderDateTime = td.ReminderDateTime.AddDays(td.RecurValue * 7)

				Case Is = 1
					Dim newDT As DateTime = New DateTime(td.ToDoDate.Year, td.ToDoDate.Month, td.ToDoDate.Day, td.ToDoTime.Hour, td.ToDoTime.Minute, td.ToDoTime.Second)

					.ToDoTime = newDT.AddMinutes(td.RecurValue)
					.ToDoDate = newDT.AddMinutes(td.RecurValue)
					.ReminderDateTime = td.ReminderDateTime.AddMinutes(td.RecurValue)

				Case Is = 2
					Dim newDT As DateTime = New DateTime(td.ToDoDate.Year, td.ToDoDate.Month, td.ToDoDate.Day, td.ToDoTime.Hour, td.ToDoTime.Minute, td.ToDoTime.Second)

					.ToDoTime = newDT.AddHours(td.RecurValue)
					.ToDoDate = newDT.AddHours(td.RecurValue)
					.ReminderDateTime = td.ReminderDateTime.AddHours(td.RecurValue)

			End Select

			.BudgetHours = td.BudgetHours
			.ContactID = td.ContactID
			.CreatedBy = td.CreatedBy
			.CreatedByID = Utility.GetEmployeeID
			.CreatedDate = Now()
			.CreatedStaffID = Utility.GetEmployeeID
			.CreatedTime = Now()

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
			' Replaces the reminder shifted inside the Select Case. It is recomputed from the new
			' date and time using the copied reminder unit and value.
			.ReminderDateTime = Utility.GetReminderDate(Utility.StealTime(.ToDoDate, .ToDoTime), .ReminderUnit, .ReminderValue)
			.ReminderOn = td.ReminderOn
			.ActivityUnit = td.ActivityUnit
			.ActivityValue = td.ActivityValue
			.ShowOnCalendar = td.ShowOnCalendar

			.IsAllDay = td.IsAllDay

			.Results = td.Results
			.SentToTimeCard = td.SentToTimeCard
			.StartTime = td.StartTime
			' The successor always starts incomplete, even though the original has just been
			' completed.
			.Completed = False
			.EditString = td.EditString

			.ToDoFor = td.ToDoFor
			.ToDoNew = td.ToDoNew

		End With

           ' Save(newToDo) inserts the successor. Its AppointmentID is then copied into
           ' td.RecurToDoID, linking the original to it.
           Me.Add(newToDo)

           Me.Save(newToDo)
           td.RecurToDoID = newToDo.AppointmentID
           RaiseEvent RecurCalled(td)

           ' Re-reads the successor by id through a separate manager. Its stored date and time are
           ' copied onto the in-memory copy, which is then saved again.
           newTD = New ToDoManager(td.RecurToDoID, ToDoManager.ID_Type.ToDoID)
           If newTD IsNot Nothing Then
               If newTD.Count > 0 Then
                   newToDo.ToDoDate = newTD(0).ToDoDate
                   newToDo.ToDoTime = newTD(0).ToDoTime
                   Me.Save(newToDo)
               End If
           End If

           ' Persists the original's new RecurToDoID. Since that field is no longer 0, this save
           ' does not clone it again.
           Me.Save(td)
	End Sub

	Public Sub ValidateActivityListSettings()
		Dim x As ToDo

		For Each x In From c In Me Where (c.Completed = False)
			If (x.ReminderOn = True) Then
				If (x.ReminderUnit <= 1) Then
					If (x.ReminderValue <= 1) Then
						x.ReminderUnit = 3
						x.ReminderValue = 15
					End If
				End If
				x.ReminderDateTime = Utility.GetReminderDate(x.ToDoDate, x.ReminderUnit, x.ReminderValue)
			End If
		Next

		Save()
	End Sub

       ''' <summary>
       ''' Only sets the display flag on each loaded item; nothing is saved.
       ''' </summary>
       Public Sub SetShowInitials(show As Boolean)
           For Each td As ToDo In Me
               td.ShowInitialsOnDisplay = show
           Next
       End Sub

   End Class
