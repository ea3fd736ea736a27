' CallsManager is a list of Calls records loaded from tblCalls through the LINQ to SQL context
' held in db. Each Load overload stores a query closure in bc_, clears the list and refills it
' from that closure. initialLoad lets the first load skip RefreshDataContext, and every later load
' refreshes the context first. Add wires each call's completion events so the manager re-raises
' them. Save and Delete write through db and keep activity-list events and Added/Modified/Deleted
' notifications in step with the rows.
Imports System.Data.Linq

Partial Public Class CallsManager
	Implements IRefreshableList(Of Calls)

	''' <summary>
	''' Rebuilds one timestamp from CallDate's year, month and day and CallTime's hour, minute and
	''' second, dropping sub-second parts, then negates Date.Compare so later calls come first; for
	''' two calls on the same day at 14:00 and 09:00 the result is -1, placing 14:00 before 09:00.
	''' </summary>
	Public Class SortByCallDateTimeDesc
        Public Function Compare(ByVal a As Calls, ByVal b As Calls) As Integer
            Dim aDate As Date = New Date(a.CallDate.Year, a.CallDate.Month, a.CallDate.Day, a.CallTime.Hour, a.CallTime.Minute, a.CallTime.Second)
            Dim bDate As Date = New Date(b.CallDate.Year, b.CallDate.Month, b.CallDate.Day, b.CallTime.Hour, b.CallTime.Minute, b.CallTime.Second)
            Return Date.Compare(aDate, bDate) * -1
        End Function
    End Class
    ''' <summary>
    ''' Every constructor sets initialLoad before calling the matching Load, so the first query runs
    ''' on the current context without RefreshDataContext.
    ''' </summary>
    Public Sub New()
		initialLoad = True
		Load()
	End Sub
	Public Sub New(ByVal ContactID As Integer)
		initialLoad = True
		Load(ContactID)
	End Sub
	Public Sub New(ByVal ID As Integer, ByVal idType As ID_Type)
		initialLoad = True
		Load(ID, idType)
	End Sub
	Public Sub New(ByVal Completed As Boolean)
		initialLoad = True
		Load(Completed)
	End Sub
	Public Sub New(ByVal ContactID As Integer, ByVal Completed As Boolean)
		initialLoad = True
		Load(ContactID, Completed)
	End Sub
	Public Sub New(ByVal employeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
		initialLoad = True
		Load(employeeID, startDate, endDate)
	End Sub
	Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
		initialLoad = True
		Load(employeeIDs, startDate, endDate)
	End Sub

	Public Sub New(ByVal filter As Func(Of tblCall, Boolean))
		initialLoad = True
		Load(filter)
	End Sub


	''' <summary>
	''' Checks the loaded items first and queries the database only on a miss; a row found there is
	''' added through the overridden Add so its events are wired, and Nothing is returned when
	''' neither source has the ID.
	''' </summary>
	Public Function [Get](ByVal CallID As Integer) As Calls
		Dim obj As Calls = Me.FirstOrDefault(Function(x) x.CallID = CallID)
		If obj Is Nothing Then
			Dim dbObj As tblCall = db.tblCalls.FirstOrDefault(Function(x) x.fldCallID = CallID)
			If dbObj IsNot Nothing Then
				obj = New Calls(dbObj)
				Me.Add(obj)
			End If
		End If
		Return obj
	End Function
	''' <summary>
	''' Holds the query closure from the most recent Load; each overload replaces it, and calling it
	''' again repeats the refresh check and the query.
	''' </summary>
	Private bc_ As Func(Of List(Of Calls))
	Public Sub Load()
		bc_ = Function()
				  ' Once any load has run, initialLoad stays False, so every later load refreshes
				  ' the context before querying.
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False

				  ' This overload applies no ordering.
				  Return (From x In db.tblCalls Select New Calls(x)).ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(ContactID As Integer)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False
				  ' ContactID -1 yields an empty list without touching the database.
				  If ContactID = -1 Then Return New List(Of Calls)
				  Dim l = From x In db.tblCalls Where x.fldContactID = ContactID
										 Order By x.fldCallDate Descending, x.fldCallTime Descending
										 Select New Calls(x)
				  Return l.ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(ByVal ID As Integer, ByVal idType As ID_Type)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False
				  Dim query As IEnumerable(Of tblCall)
				  Select Case idType
					  Case ID_Type.ContactID
						  query = From x In db.tblCalls Where x.fldContactID = ID
														  Order By x.fldCallDate Descending, x.fldCallTime Descending
					  Case ID_Type.EmployeeID
						  query = From x In db.tblCalls Where x.fldFor = ID
														  Order By x.fldCallDate Descending, x.fldCallTime Descending
					  Case ID_Type.ConfirmationID
						  ' Unlike the other cases, this filter has no Order By, so rows come back
						  ' in store order.
						  query = From x In db.tblCalls Where x.fldScheduleSource = 837 And x.fldScheduleSourceID = ID
					  Case ID_Type.CallID
						  query = From x In db.tblCalls Where x.fldCallID = ID
														  Order By x.fldCallDate Descending, x.fldCallTime Descending
					  Case ID_Type.ProjectID
						  query = From x In db.tblCalls Where x.fldCallProjectID = ID
														  Order By x.fldCallDate Descending, x.fldCallTime Descending
					  ' Any other ID_Type value falls back to the contact filter.
					  Case Else
						  query = From x In db.tblCalls Where x.fldContactID = ID
														  Order By x.fldCallDate Descending, x.fldCallTime Descending
				  End Select
				  Return query.Select(Function(x) New Calls(x)).ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(Completed As Boolean)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False

				  Dim query As IQueryable(Of tblCall)
				  ' SuperAdmin or SuperUser sees every call; anyone else is limited through an
				  ' inner join to calls whose contact has the current CompanyID, so calls with no
				  ' matching contact drop out. Completed True ignores completion, while False
				  ' keeps calls whose fldCompleted is False or null, since GetValueOrDefault turns
				  ' null into False.
				  If My.MyNamespace.SuperAdmin Or My.MyNamespace.SuperUser Then
					  If Completed Then
						  query = From x In db.tblCalls
								   Order By x.fldCallDate Descending, x.fldCallTime Descending
					  Else
						  query = From x In db.tblCalls Where x.fldCompleted.GetValueOrDefault = Completed
								   Order By x.fldCallDate Descending, x.fldCallTime Descending
					  End If
				  Else
					  If Completed Then
						  query = From x In db.tblCalls
								   Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
								   Where c.fldCompanyID.GetValueOrDefault = My.MyNamespace.CompanyID
								   Order By x.fldCallDate Descending, x.fldCallTime Descending
								   Select x
					  Else
						  query = From x In db.tblCalls
								   Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
								   Where x.fldCompleted.GetValueOrDefault = Completed _
										 And c.fldCompanyID.GetValueOrDefault = My.MyNamespace.CompanyID
								   Order By x.fldCallDate Descending, x.fldCallTime Descending
								   Select x
					  End If
				  End If
				  Return query.Select(Function(x) New Calls(x)).ToList
			  End Function

		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(ContactID As Integer, Completed As Boolean)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False

				  Dim query As IQueryable(Of tblCall)
				  If Completed Then
					  query = From x In db.tblCalls
							   Where x.fldContactID = ContactID
							   Order By x.fldCallDate Descending, x.fldCallTime Descending
				  Else
					  ' A null fldCompleted counts as not completed, so unfinished calls include
					  ' those never marked either way.
					  query = From x In db.tblCalls
							   Where x.fldContactID = ContactID _
									 And (x.fldCompleted = Completed Or x.fldCompleted.HasValue = False)
							   Order By x.fldCallDate Descending, x.fldCallTime Descending
				  End If

				  Return query.Select(Function(x) New Calls(x)).ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(employeeID As Integer, startDate As Date, endDate As Date)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False

				  ' A null fldFor matches employee 0, and a null call date is compared as
				  ' Utility.NullDate. Rows are ordered by date, then time, newest first.
				  Dim query As IQueryable(Of tblCall) = From x In db.tblCalls
														Where x.fldFor.GetValueOrDefault = employeeID _
																  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) >= startDate _
																  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) <= endDate
														Order By x.fldCallDate Descending, x.fldCallTime Descending

				  Return query.Select(Function(x) New Calls(x)).ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub
	Public Sub Load(EmployeeIDs As List(Of Integer), startDate As Date, endDate As Date)
		bc_ = Function()
				  If Not initialLoad Then
					  RefreshDataContext()
				  End If
				  initialLoad = False

				  ' A null fldFor becomes 0, so a list containing 0 also picks up unassigned
				  ' calls; both ends of the date range are inclusive.
				  Dim query As IQueryable(Of tblCall) = From x In db.tblCalls
														Where EmployeeIDs.Contains(x.fldFor.GetValueOrDefault) _
																  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) >= startDate _
																  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) <= endDate
														Order By x.fldCallDate Descending, x.fldCallTime Descending

				  Return query.Select(Function(x) New Calls(x)).ToList
			  End Function
		Clear()
		Me.AddRange(bc_())
	End Sub

	''' <summary>
	''' filter is a Func rather than an Expression, so Where runs in memory over every row fetched
	''' from tblCalls. The refresh happens here, outside the closure, and the results are ordered by
	''' BeginTime ascending, not newest first.
	''' </summary>
	Public Sub Load(filter As Func(Of tblCall, Boolean))
		Clear()
		If Not initialLoad Then
			RefreshDataContext()
		End If
		initialLoad = False

		bc_ = Function()
				  Return db.tblCalls.Where(filter).Select(Function(x) New Calls(x)).ToList
			  End Function
		Me.AddRange((From x In bc_().ToList Order By x.BeginTime).ToList)
	End Sub
	Public ReadOnly Property UniqueIdentifier As Guid
		Get
			' The GUID is created on first read and stays the same afterwards.
			If UniqueID = Guid.Empty Then UniqueID = Guid.NewGuid
			Return UniqueID
		End Get
	End Property
	Public Overrides Sub Add(ByVal item As Calls)
		MyBase.Add(item)
		AddHandler item.CallCompleted, AddressOf Calls_CallCompleted
		AddHandler item.CallUnCompleted, AddressOf Calls_CallUnCompleted
	End Sub
	Protected Overrides Function GetItemID(ByVal item As Calls) As Integer
		Return item.CallID
	End Function
	Protected Overrides Function Refresh(ByVal item As Calls) As Boolean
		' DLookup confirms the row still exists, with nz mapping a missing result to 0; only
		' existing rows are overwritten from the database, and False tells the caller the row is
		' gone.
		Dim exists As Boolean = nz(DLookup("fldCallID", "tblCalls", "fldCallID = " & item.CallID), 0) > 0
		If exists Then
			db.Refresh(RefreshMode.OverwriteCurrentValues, item.CallsTable)
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' The new call is in the list with events wired but is not written to the database until Save.
	''' </summary>
	Public Overrides Function AddNew() As Calls
		Dim c As New Calls
		c.TaskList = True
		Add(c)
		Return c
	End Function
	Public Overrides Sub Save()
		For Each c In Me
			Save(c)
		Next
	End Sub
	''' <summary>
	''' Only changed calls are written; a CallID of Nothing (0) means an insert, otherwise the
	''' modifier and time are stamped. After the submit, incomplete calls get an activity-list event
	''' created and completed ones have theirs completed. IsNew picks between Added and Modified,
	''' and HasChanged is cleared last.
	''' </summary>
	Public Overrides Sub Save(ByVal c As Calls)
		If c.HasChanged Then
			If c.CallID = Nothing Then
				db.tblCalls.InsertOnSubmit(c.CallsTable)
			Else
				c.ModifiedBy = My.MyNamespace.EmployeeID
				c.ModifiedDate = Date.Now
			End If
			SubmitChanges(db)
			If c.HasChanged And c.Completed = False Then
				CreateActivityListEvent(c, False, Nothing)
			ElseIf c.Completed Then
				CompleteActivityListEvent(c, False, Nothing)
			End If

			If c.IsNew Then
				RaiseAdded(c)
			Else
				RaiseModified(c)
			End If
			c.HasChanged = False
		End If
	End Sub
	''' <summary>
	''' The activity event is removed and Deleted is raised before anything else. A positive
	''' ScheduleSourceID loads that schedule and clears its ConfirmationCall flag. The row is
	''' deleted only when CallID is set, so an unsaved call is just dropped from the list.
	''' </summary>
	Public Overrides Sub Delete(ByVal c As Calls)
		DeleteActivityListEvent(c, False, Nothing)
		RaiseDeleted(c)
		Dim objType As Integer = c.ScheduleSourceID
		If objType > 0 Then
			Using sm As New ScheduleManager(objType, ScheduleManager.ID_Type.ScheduleID)
				If sm.Count > 0 Then
					sm(0).ConfirmationCall = False
					sm.Save(sm(0))
				End If
			End Using
		End If
		If c.CallID <> Nothing Then
			' Removes document links of event type 1 tied to this call before the call row itself
			' goes.
			RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 1L & " AND fldEventID = " & c.CallID)
			db.tblCalls.DeleteOnSubmit(c.CallsTable)
			SubmitChanges(db)
		End If
		If Me.Contains(c) Then
			Remove(c)
		End If
	End Sub
	''' <summary>
	''' Drops completed calls from the list only; the database is not touched.
	''' </summary>
	Public Sub RemoveCompleted()
		RemoveAll(Function(itm) itm.Completed)
	End Sub
	Private Sub Calls_CallCompleted(ByRef c As Calls)
		RaiseEvent CallCompleted(c)
	End Sub
	Private Sub Calls_CallUnCompleted(ByRef c As Calls)
		RaiseEvent CallUnCompleted(c)
	End Sub
	''' <summary>
	''' Each incomplete call is put on the task list with a reminder at 01:00 on its call date, so a
	''' call at 14:30 gets a reminder at 01:00 that same day; Save then writes every changed call.
	''' </summary>
	Public Sub ValidateActivityListSettings()
		Dim calls = From c In Me Where c.Completed = False
		For Each c In calls
			c.TaskList = True
			c.ReminderDateTime = c.CallDate.Date.AddHours(1)
		Next
		Save()
	End Sub
	''' <summary>
	''' An ID not in the list is fetched and added if it exists; a loaded one is reloaded from the
	''' database.
	''' </summary>
	Public Overrides Sub RefreshItem(ByVal itemID As Integer)
		Dim i As Calls = Me.FirstOrDefault(Function(x) x.CallID = itemID)
		If i Is Nothing Then
			Dim dbObj As tblCall = db.tblCalls.FirstOrDefault(Function(x) x.fldCallID = itemID)
			If dbObj IsNot Nothing Then Add(New Calls(dbObj))
		Else
			RefreshItem(i)
		End If
	End Sub
	Public Overrides Sub RefreshItem(itm As Calls)
		If itm Is Nothing Then
			Exit Sub
        End If
        ' OverwriteCurrentValues discards unsaved edits, which is why HasChanged is cleared right
        ' after.
        db.Refresh(RefreshMode.OverwriteCurrentValues, itm.CallsTable)
		itm.HasChanged = False
	End Sub
	''' <summary>
	''' Sets the display flag on each loaded call without saving anything.
	''' </summary>
	Public Sub SetShowInitials(ByVal show As Boolean)
		For Each c In Me
			c.ShowInitialsOnDisplay = show
		Next
	End Sub
End Class
