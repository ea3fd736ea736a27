Partial Public Class ActivityManager
    Inherits IRefreshableList(Of Activity)
    Implements IDisposable

    ''' <summary>
    ''' Each Fill method runs only when its flag in args is set. It queries the employee's rows,
    ''' reports progress for each row, wraps the row in an object, passes it to
    ''' Utility.CreateActivityListEvent together with this manager, and then disposes the wrapper.
    ''' </summary>
    Friend Sub FillProjectNotes(ByVal args As RebuildEventArgs)
        If args.Projects = True Then
            ' The join keeps only notes whose project row still exists.
            Dim projectnotes = (From x In db.tblProjectNotes Join y In db.tblProjects On x.fldProjectNoteProjectID Equals y.fldProjectID Where x.ActivityListEmployeeID = args.EmployeeID Select x)
            ' Count runs its own query before the loop reads the rows.
            Dim Total As Double = projectnotes.Count
            ' Current is incremented before each report, so the positions run from 1 to Total.
            ' With 5 rows, the calls report (5,1) through (5,5). Both values are Doubles and are
            ' converted with CInt only when reported.
            Dim Current As Double = 0
            For Each pn As tblProjectNote In projectnotes
                Current += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Project Notes", CInt(Total), CInt(Current))
                Dim p As New ProjectNotes(pn)
                Utility.CreateActivityListEvent(p, args.EmployeeID, True, Me)
                ' The wrapper is disposed after CreateActivityListEvent returns, so that call must
                ' finish using it before then.
                p.Dispose()
            Next
            ' This clears only the local query reference. The next call builds a new query.
            projectnotes = Nothing
        End If

    End Sub

    Friend Sub FillToDos(ByVal args As RebuildEventArgs)

        If args.ToDos = True Then
            ' The private event type list is fetched once, before the query, and is used inside it
            ' as a Contains filter.
            Dim eventTypeList = Utility.GetPrivateEventTypeList()

            ' A null completed flag counts as open, and a null event type is checked as 0, so
            ' untyped to-dos stay unless 0 is in the private list.
            Dim todos = (From x In db.tblToDos Where (x.fldToDoCompleted = False Or x.fldToDoCompleted.HasValue = False) And x.fldToDoEmployeeID = args.EmployeeID And Not eventTypeList.Contains(CInt(If(x.fldEventTypeID Is Nothing, 0, x.fldEventTypeID))))

            Dim Total As Double = todos.Count
            Dim Current As Double = 0
            For Each t As tblToDo In todos
                Current += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : ToDos", CInt(Total), CInt(Current))
                Dim todo As New ToDo(t)
                If todo.Popup = True Then
                    Dim appDate As Date = todo.ToDoDate.AddHours(todo.ToDoTime.Hour)
                    Dim reminderDateTime As Date = appDate.AddMinutes(todo.ToDoTime.Minute)
                    ' Only pop-up to-dos get a ReminderDateTime here. Utility.GetReminderDate
                    ' derives it from the base time together with the to-do's ReminderUnit and
                    ' ReminderValue.
                    todo.ReminderDateTime = Utility.GetReminderDate(reminderDateTime, todo.ReminderUnit, todo.ReminderValue)
                End If
                ' Unlike project notes and notes, this overload is called without the employee ID.
                Utility.CreateActivityListEvent(todo, True, Me)
                ' The check avoids disposing the to-do a second time.
                If todo.IsDisposed = False Then todo.Dispose()
            Next
            todos = Nothing
        End If

    End Sub

    Friend Sub FillDocuments(ByVal args As RebuildEventArgs)

        If args.Documents = True Then

            ' Document reviews have no private event type filter. A null fldCompleted counts as
            ' open, the same as for to-dos.
            Dim documents = (From x In db.tblDocumentReviews Where (x.fldCompleted = False Or x.fldCompleted.HasValue = False) And x.fldEmployeeID = args.EmployeeID)

            Dim Total As Double = documents.Count
            Dim Current As Double = 0
            For Each d As tblDocumentReview In documents
                Current += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Document Reviews", CInt(Total), CInt(Current))
                Dim dr As New DocumentReview(d)
                Utility.CreateActivityListEvent(dr, True, Me)
                dr.Dispose()
            Next
            documents = Nothing
        End If

    End Sub

    Friend Sub FillNotes(ByVal args As RebuildEventArgs)

        If args.Notes = True Then
            Dim eventTypeList = Utility.GetPrivateEventTypeList()

            ' Private event types are excluded, and a null type is checked as 0.
            Dim notes = (From x In db.tblNotes Where x.Completed = False And x.ActivityListEmployeeID = args.EmployeeID And Not eventTypeList.Contains(CInt(If(x.EventTypeID Is Nothing, 0, x.EventTypeID))))
            Dim Total As Double = notes.Count
            Dim Current As Double = 0
            ' Each note is turned into a Note and then released before the next row is read.
            For Each n As tblNote In notes
                Current += 1
                DatabaseUpdate.ReportProgress("Processing Current Events : Notes", CInt(Total), CInt(Current))
                Dim d As New Note(n)
                Utility.CreateActivityListEvent(d, args.EmployeeID, True, Me)
                If d.IsDisposed = False Then d.Dispose()

            Next
            notes = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Resets the activity to not done, unread and not dismissed.
    ''' </summary>
    Public Shared Sub UncompleteActivityListItem(ByVal a As Activity)
        ' The method is Shared and uses no manager state. It changes only these three in-memory
        ' flags on the given activity and does not touch db.
        a.Done = False
        a.Unread = True
        a.Dismissed = False
    End Sub

End Class
