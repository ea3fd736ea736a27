' Keeps an in-memory list of Calls objects built from LINQ to SQL tblCalls rows, and reads and
' writes them through the shared data context db. Each constructor sets initialLoad and calls the
' matching Load overload. Each Load stores its query in awd as a closure, then clears the list and
' fills it from awd, so a later run of awd refreshes the context before it queries. Add wires each
' item's completion events to the manager's own events. Save and Delete push changes through
' Utility.SubmitChanges and raise Added, Modified or Deleted notifications.
Imports System.Data.Linq
Imports System.Data.Linq.SqlClient

Partial Public Class CallsManager
    Inherits IRefreshableList(Of Calls)

    Public Sub New()
        MyBase.New()
        ' initialLoad must be True before Load runs, so the first awd call skips
        ' RefreshDataContext; awd then sets it to False, so any later call reloads from a
        ' refreshed context.
        initialLoad = True
        Load()
    End Sub
    Public Sub New(ByVal ContactID As Integer)
        MyBase.New()
        initialLoad = True
        Load(ContactID)
    End Sub

    Public Sub New(ID As Integer, idType As ID_Type)
        MyBase.New()
        initialLoad = True
        Load(ID, idType)
    End Sub

    Public Sub New(ByVal Completed As Boolean)
        MyBase.New()
        initialLoad = True
        Load(Completed)
    End Sub

    Public Sub New(ByVal ContactID As Integer, ByVal Completed As Boolean)
        MyBase.New()
        initialLoad = True
        Load(ContactID, Completed)
    End Sub

    Public Sub New(ByVal employeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
        MyBase.New()
        initialLoad = True
        Load(employeeID, startDate, endDate)
    End Sub

    Public Sub New(ByVal employeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
        MyBase.New()
        initialLoad = True
        Load(employeeIDs, startDate, endDate)
    End Sub

    Public Sub New(filter As System.Func(Of tblCall, Boolean))
        MyBase.New()
        initialLoad = True
        Load(filter)
    End Sub

    Public Function [Get](CallID As Integer) As Calls
        ' Looks in the loaded list first, then in the database by fldCallID. A row found there is
        ' wrapped and put through Add, so its events are wired and later calls return the same
        ' object. Returns Nothing when neither source has the call.
        Dim c As Calls = Me.FirstOrDefault(Function(x) x.AppointmentID = CallID)
        If c Is Nothing Then
            Dim tc As tblCall = db.tblCalls.FirstOrDefault(Function(x) x.fldCallID = CallID)
            If Not tc Is Nothing Then
                c = New Calls(tc)
                Me.Add(c)
            End If
        End If
        Return c
    End Function


    Public Sub Load()
        ' Loads every tblCalls row with no ordering; the initialLoad check means only the first
        ' run of awd skips the refresh.
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Return (From x In db.tblCalls Select New Calls(x)).ToList
              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal ContactID As Integer)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  ' A ContactID of -1 returns an empty list without querying the database.
                  If ContactID = -1 Then
                      Return New List(Of Calls)
                  End If
                  ' Newest first: sorted by call date, and by time within the same date, both
                  ' descending.
                  Dim dv As IQueryable(Of Calls) = From x In db.tblCalls Where x.fldContactID = ContactID _
                  Order By x.fldCallDate Descending, x.fldCallTime Descending _
                  Select New Calls(x)
                  Return dv.ToList
              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal ID As Integer, idType As ID_Type)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim dv As IEnumerable(Of tblCall)
                  ' Case Else uses the same contact filter as ContactID. The ConfirmationID case
                  ' matches rows whose fldScheduleSource is 837 and whose fldScheduleSourceID
                  ' equals ID; it has no Order By, so those rows are not sorted.
                  Select Case idType
                      Case ID_Type.ContactID
                          dv = From x In db.tblCalls Where x.fldContactID = ID _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending
                      Case ID_Type.EmployeeID
                          dv = From x In db.tblCalls Where x.fldFor = ID _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending
                      Case ID_Type.ConfirmationID
                          dv = From x In db.tblCalls Where x.fldScheduleSource = 837 And x.fldScheduleSourceID = ID
                      Case ID_Type.CallID
                          dv = From x In db.tblCalls Where x.fldCallID = ID _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending
                      Case ID_Type.ProjectID
                          dv = From x In db.tblCalls Where x.fldCallProjectID = ID _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending

                      Case Else
                          dv = From x In db.tblCalls Where x.fldContactID = ID _
                          Order By x.fldCallDate Descending, x.fldCallTime Descending
                  End Select

                  Return (From x In dv Select New Calls(x)).ToList
              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal Completed As Boolean)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim dv As IQueryable(Of tblCall)
                  ' SuperAdmin or SuperUser sees calls from every company. Other users see only
                  ' calls whose contact has fldCompanyID equal to My.MyNamespace.CompanyID. A null
                  ' company compares as 0, and the inner join drops calls with no matching
                  ' contact.
                  If (My.MyNamespace.SuperAdmin Or My.MyNamespace.SuperUser) Then
                      ' Completed True applies no completion filter and returns all calls. False
                      ' returns calls whose fldCompleted is False or null, because
                      ' GetValueOrDefault(False) maps null to False.
                      If Completed Then
                          dv = From x In db.tblCalls _
                          Order By x.fldCallDate Descending, x.fldCallTime Descending
                      Else
                          dv = From x In db.tblCalls Where x.fldCompleted.GetValueOrDefault(False) = Completed _
                          Order By x.fldCallDate Descending, x.fldCallTime Descending
                      End If

                  Else
                      If Completed Then
                          dv = (From x In db.tblCalls Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                              Where c.fldCompanyID.GetValueOrDefault(0) = My.MyNamespace.CompanyID
                              Order By x.fldCallDate Descending, x.fldCallTime Descending Select x)

                      Else
                          dv = (From x In db.tblCalls Join c In db.tblContacts On x.fldContactID Equals c.fldContactID
                                    Where x.fldCompleted.GetValueOrDefault(False) = Completed And
                                    c.fldCompanyID.GetValueOrDefault(0) = My.MyNamespace.CompanyID
                                    Order By x.fldCallDate Descending, x.fldCallTime Descending Select x)
                      End If

                  End If
                  Return (From x In dv Select New Calls(x)).ToList
              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal ContactID As Integer, ByVal Completed As Boolean)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim dv As IQueryable(Of tblCall)
                  ' Completed has the same meaning here: True returns every call for the contact.
                  ' False returns the calls that are not completed, and the HasValue test counts a
                  ' null fldCompleted as not completed.
                  If Completed Then
                      dv = From x In db.tblCalls Where x.fldContactID = ContactID _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending
                  Else
                      dv = From x In db.tblCalls Where x.fldContactID = ContactID And _
                                                       (x.fldCompleted = Completed Or x.fldCompleted.HasValue = False) _
                      Order By x.fldCallDate Descending, x.fldCallTime Descending
                  End If
                  Return (From x In dv Select New Calls(x)).ToList
              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal employeeID As Integer, ByVal startDate As Date, ByVal endDate As Date)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim dv As IQueryable(Of tblCall)
                  ' A null fldFor becomes 0, so employeeID 0 matches unassigned calls. A null date
                  ' becomes Utility.NullDate. Both bounds are inclusive.
                  dv = From x In db.tblCalls Where x.fldFor.GetValueOrDefault(0) = employeeID _
                  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) >= startDate _
                  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) <= endDate _
                  Order By x.fldCallDate Descending, x.fldCallTime Descending

                  Return (From x In dv Select New Calls(x)).ToList

              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    Public Sub Load(ByVal EmployeeIDs As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date)
        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim dv As IQueryable(Of tblCall)
                  ' A null fldFor is read as 0, as in the single-employee overload, so putting 0
                  ' in EmployeeIDs includes unassigned calls. An empty list matches no rows.
                  dv = From x In db.tblCalls Where EmployeeIDs.Contains(x.fldFor.GetValueOrDefault(0)) _
                  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) >= startDate _
                  And x.fldCallDate.GetValueOrDefault(Utility.NullDate) <= endDate _
                  Order By x.fldCallDate Descending, x.fldCallTime Descending

                  Return (From x In dv Select New Calls(x)).ToList

              End Function
        Clear()
        AddRange(awd.Invoke)
    End Sub

    ''' <summary>
    ''' Like the other overloads, awd refreshes the context on later runs and sorts by BeginTime.
    ''' Because filter is a Func and not an Expression, the Where runs in memory over every
    ''' tblCalls row, and the BeginTime sort is done locally.
    ''' </summary>
    Public Sub Load(filter As System.Func(Of tblCall, Boolean))
        ' Unlike the other overloads, the list is cleared before awd is built. The list is then
        ' filled from a re-sorted copy of awd's result.
        Clear()


        awd = Function()
                  If initialLoad = False Then
                      RefreshDataContext()
                  End If
                  initialLoad = False
                  Dim rows As List(Of Calls) = (From x In db.tblCalls.Where(filter) Select New Calls(x)).ToList
                  Return (From x In rows Order By x.BeginTime Select x).ToList
              End Function
        Dim ss As List(Of Calls) = awd.Invoke.ToList
        AddRange((From x In ss Order By x.BeginTime Select x).ToList)
        Return
    End Sub

    Public ReadOnly Property UniqueIdentifier As Guid
        Get
            ' The Guid is created on the first read and returned unchanged after that, unless
            ' UniqueID is set elsewhere.
            If UniqueID = Guid.Empty Then UniqueID = Guid.NewGuid()
            Return UniqueID
        End Get
    End Property

    ''' <summary>
    ''' Every item passed through Add has its CallCompleted and CallUnCompleted events forwarded
    ''' through the manager's events of the same names.
    ''' </summary>
    Public Overrides Sub Add(item As Calls)
        MyBase.Add(item)
        AddHandler item.CallCompleted, AddressOf Calls_CallCompleted
        AddHandler item.CallUnCompleted, AddressOf Calls_CallUnCompleted
    End Sub

    ''' <summary>
    ''' Items are identified by AppointmentID, which Get and RefreshItem compare with
    ''' tblCalls.fldCallID.
    ''' </summary>
    Protected Overrides Function GetItemID(item As Calls) As Integer
        Return item.AppointmentID
    End Function

    Protected Overrides Function Refresh(item As Calls) As Boolean
        ' DLookup checks that the row still exists. nz turns a missing result into 0, so an
        ' unsaved call (ID 0) or a deleted one returns False without touching the context. When
        ' the row exists, the entity's values are overwritten from the database and any local
        ' edits are lost.
        Dim ret As Boolean = Utility.nz(Utility.DLookup("fldCallID", "tblCalls", "fldCallID = " & item.AppointmentID), 0) > 0
        If ret Then
            db.Refresh(RefreshMode.OverwriteCurrentValues, item.CallsTable)
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function AddNew() As Calls
        ' The new call is not in the database yet; Save inserts it because its AppointmentID is 0.
        ' Going through Add wires its events.
        Dim c As New Calls
        c.TaskList = True
        Add(c)
        Return c
    End Function

    Public Overrides Sub Save()
        ' Each item is saved on its own, so every changed item causes its own SubmitChanges.
        For Each x In Me
            Save(x)
        Next
    End Sub

    Public Overrides Sub Save(c As Calls)
        If c.HasChanged Then
            ' AppointmentID 0 marks a call that has not been saved, so its entity is queued for
            ' insert. Existing rows get ModifiedBy and ModifiedDate set before the submit, so both
            ' values are written in the same SubmitChanges.
            If c.AppointmentID = 0 Then
                db.tblCalls.InsertOnSubmit(c.CallsTable)
            Else
                c.ModifiedBy = My.MyNamespace.EmployeeID
                c.ModifiedDate = DateTime.Now
            End If

            Utility.SubmitChanges(db)

            ' HasChanged is still True here because it is cleared only at the end.
            If c.HasChanged And Not c.Completed Then
                Utility.CreateActivityListEvent(c, False, Nothing)
            ElseIf c.Completed Then
                Utility.CompleteActivityListEvent(c, False, Nothing)
            End If

            ' IsNew decides whether listeners receive Added or Modified.
            If c.IsNew Then

                RaiseAdded(c)
            Else
                RaiseModified(c)
            End If
            ' If SubmitChanges throws, this line is never reached and the item stays marked as
            ' changed.
            c.HasChanged = False
        End If
    End Sub

    Public Overrides Sub Delete(c As Calls)
        ' The activity event is removed and Deleted is raised before any database work, so this
        ' also happens for a call that was never saved.
        Utility.DeleteActivityListEvent(c, False, Nothing)
        RaiseDeleted(c)
        Dim id = c.ScheduleSourceID
        ' When the call came from a schedule (ScheduleSourceID above 0), the first matching
        ' schedule has ConfirmationCall cleared and is saved. Using disposes the ScheduleManager
        ' afterwards.
        If id > 0 Then
            Using sm As ScheduleManager = New ScheduleManager(id, ScheduleManager.ID_Type.ScheduleID)
                If sm.Count > 0 Then
                    sm(0).ConfirmationCall = False
                    sm.Save(sm(0))
                End If
            End Using
        End If
        ' Only a saved call has rows to delete. Its document-event links are removed with raw SQL
        ' first, and then the tblCalls row is deleted and submitted.
        If c.AppointmentID <> 0 Then
            Utility.RunSQL( _
            "DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & 1L & " AND fldEventID = " & c.AppointmentID)


            db.tblCalls.DeleteOnSubmit(c.CallsTable)
            Utility.SubmitChanges(db)
        End If
        ' The item is removed from the list last, and only if the list holds it, so deleting a
        ' call that is not in this list still updates the database.
        If Me.Contains(c) Then Me.Remove(c)
    End Sub

    Public Class SortByCallDateTimeDesc
        Public Function Compare(ByVal a As Calls, ByVal b As Calls) As Integer
            ' CallDate supplies the date and CallTime the time of day; fractions of a second are
            ' dropped, so calls within the same second compare as equal. Example: a at 10:00:00
            ' and b at 09:30:00 on the same day gives bd.CompareTo(ad) = -1, so a sorts first.
            Dim ad As New DateTime(a.CallDate.Year, a.CallDate.Month, a.CallDate.Day, a.CallTime.Hour, _
                                   a.CallTime.Minute, a.CallTime.Second)
            Dim bd As New DateTime(b.CallDate.Year, b.CallDate.Month, b.CallDate.Day, b.CallTime.Hour, _
                                   b.CallTime.Minute, b.CallTime.Second)
            ' Returns -1 when a is later than b, 1 when a is earlier, and 0 when they are equal.
            Compare = bd.CompareTo(ad)
        End Function
    End Class


    Public Sub RemoveCompleted()
        ' Removes completed calls from the in-memory list only; database rows are not touched.
        Me.RemoveAll(Function(itm) itm.Completed)
    End Sub

    ''' <summary>
    ''' Re-raising the item's event lets listeners subscribe once to the manager instead of to each
    ''' call.
    ''' </summary>
    Private Sub Calls_CallCompleted(ByRef c As Calls)
        RaiseEvent CallCompleted(c)
    End Sub

    Private Sub Calls_CallUnCompleted(ByRef c As Calls)
        RaiseEvent CallUnCompleted(c)
    End Sub

    Public Sub ValidateActivityListSettings()
        ' Each uncompleted call gets TaskList set and a reminder at 01:00 on its call date
        ' (CallDate.Date plus one hour). Save() then writes every item whose HasChanged is set.
        For Each x In Me.Where(Function(c) Not c.Completed)
            x.TaskList = True
            x.ReminderDateTime = x.CallDate.Date.AddHours(1)
        Next
        Save()
    End Sub

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' A call that is not loaded is fetched and added, since it has just been read. A loaded
        ' call is refreshed from the database.
        Dim found As Calls = Me.FirstOrDefault(Function(x) x.AppointmentID = itemID)
        If found Is Nothing Then
            Dim tc As tblCall = db.tblCalls.FirstOrDefault(Function(x) x.fldCallID = itemID)
            If Not tc Is Nothing Then Me.Add(New Calls(tc))
        Else
            RefreshItem(found)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Calls)
        If itm Is Nothing Then Return
        ' OverwriteCurrentValues replaces pending edits with the stored values, so HasChanged is
        ' reset to match. A Nothing item is ignored.
        db.Refresh(RefreshMode.OverwriteCurrentValues, itm.CallsTable)
        itm.HasChanged = False
    End Sub

    Public Sub SetShowInitials(ByVal show As Boolean)
        ' Sets the display flag on every loaded call without saving anything.
        For Each c In Me
            c.ShowInitialsOnDisplay = show
        Next
    End Sub
End Class
