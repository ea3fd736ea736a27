Imports Xunit

''' <summary>
''' To-dos saved through ToDoManager.Save(): the stamps and events of a save, and the next occurrence
''' a completed recurring to-do gets; reopening a to-do whose checklist is not done.
''' </summary>
Public Class ToDoManagerTests

    <Fact>
    Public Sub ASavedToDoIsStampedAndAnnounced()
        StandIn.Use()
        Dim added As New List(Of ToDo)
        Dim onAdded As ManagedObjectEventHandler(Of ToDo) = Sub(e) added.Add(e.Item)
        AddHandler ToDoManager.Added, onAdded
        Try
            Using todos As New ToDoManager(0, ToDoManager.ID_Type.ToDoID)
                Dim td = todos.AddNew()
                td.EmployeeID = StandIn.NewID() : td.BeginTime = Date.Today.AddHours(9) : td.Notes = "Call back"
                todos.Save()
                Assert.Contains(td, added)
                Assert.IsType(Of Date)(Utility.DLookup("fldModifiedDate", "tblToDos", "fldToDoID = " & td.AppointmentID))
            End Using
        Finally
            RemoveHandler ToDoManager.Added, onAdded
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub TheNextOccurrenceIsRemindedBeforeItsOwnDate()
        StandIn.Use()
        Try
            Using todos As New ToDoManager(0, ToDoManager.ID_Type.ToDoID)
                Dim td = todos.AddNew()
                td.EmployeeID = StandIn.NewID() : td.BeginTime = Date.Today.AddHours(9)
                td.RecurOn = True : td.RecurUnit = 4 : td.RecurValue = 1
                todos.Save()
                td.Completed = True
                todos.Save()
                ' weekly, reminded 15 minutes before (a new to-do's reminder)
                Dim nextOne = todos.Single(Function(x) x.AppointmentID = td.RecurToDoID)
                Assert.Equal(Date.Today.AddDays(7).AddHours(9).AddMinutes(-15), nextOne.ReminderDateTime)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ATaskWithAnOpenChecklistItemIsReopenedWhenChecklistsMustBeDone()
        StandIn.Use()
        Dim company = MyCompany.Cache.MyCompany2, rule As Boolean = company.CompleteCheckListBeforeTask, disabled As Boolean = Utility.DisableUI
        Try
            Dim td As New ToDo With {.CheckListItems = New CheckListManager()}
            td.Completed = True
            td.CheckListItems.AddNew()
            company.CompleteCheckListBeforeTask = True
            Utility.DisableUI = True
            Dim reopened As Boolean
            AddHandler td.ToDoUnCompleted, Sub(ByRef t As ToDo) reopened = True
            td.Completed = False
            Assert.True(reopened)
        Finally
            company.CompleteCheckListBeforeTask = rule
            Utility.DisableUI = disabled
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
