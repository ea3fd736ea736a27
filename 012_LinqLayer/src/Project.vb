' Wraps one tblProject LINQ row, held in ProjectTable, and exposes its columns as typed
' properties. Getters turn nulls into defaults through nz, and most setters write only on a real
' change, then raise HasChanged, often set ChangeSeverity to Major, and set dirty flags
' (ReminderNeedsUpdated, AssignmentReminderNeedsUpdate, PortalNeedsUpdate, DocMgmtNeedsUpdate) for
' other code to act on after saving. Read-only members build display text, status summaries and
' budget ratios, many with direct DLookup, ExecuteScalar or ScalarConnection queries run on every
' read. Shared members compare hours, fee, cost and delivery against red and yellow thresholds to
' create or delete alert events, and choose the current or next status from assignment lists.
' Nothing here writes the project row: Save only raises SaveProject, and whatever handles that
' event does the write.
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports LinqLayer.OTMy
Imports System.Windows.Forms
Imports LinqLayer.MyCompany
Imports System.ComponentModel

<System.Reflection.Obfuscation(Feature:="renaming", ApplyToMembers:=True, Exclude:=True, StripAfterObfuscation:=True)>
<System.Reflection.Obfuscation(Feature:="controlflow", ApplyToMembers:=True, Exclude:=True, StripAfterObfuscation:=True)>
Partial Public Class Project
  Inherits ManagedDTO
  Implements IComparable(Of Project)

  ''' <summary>
  ''' Signature of the SaveProject event; the handler receives the project instance to persist.
  ''' </summary>
  Public Delegate Sub SaveProjectEventHandler(p As Project)
  ''' <summary>
  ''' Raised by Save, and so also at the end of the shared SetCurrentStatus(p, ...), with the
  ''' instance being saved as its argument.
  ''' </summary>
  Public Event SaveProject As SaveProjectEventHandler

  ''' <summary>
  ''' Result type of the four Evaluate* functions. EvaluateAlerts creates an event for Yellow or Red
  ''' and compares the result with 0, which is Green, to decide when to delete that category's
  ''' events.
  ''' </summary>
  Public Enum AlertLevel As Integer
    Green = 0
    Yellow = 1
    Red = 2
  End Enum

#Region "Properties"

  ''' <summary>
  ''' Backing row for nearly every property. Both constructors set it, and Dispose sets it to
  ''' Nothing, so any property read after disposal dereferences Nothing.
  ''' </summary>
  Public Property ProjectTable As tblProject

  ''' <summary>
  ''' Gives the base class untyped access to the row. The setter assigns through an implicit
  ''' conversion, so an object that is not a tblProject fails when it is set.
  ''' </summary>
  Public Overrides Property DataSource() As Object
    Get
      Return ProjectTable
    End Get
    Set(ByVal value As Object)
      ProjectTable = value
    End Set
  End Property

  ''' <summary>
  ''' The base class identifies the project by its primary key. ReportDescription builds its lookup
  ''' filter from this value.
  ''' </summary>
  Public Overrides ReadOnly Property Identity() As Integer
    Get
      Return ProjectID
    End Get
  End Property

  Private _contactObject As Contact
  ''' <summary>
  ''' Loads the contact lazily, and only when ContactID is positive. If the lookup fails or the
  ''' manager is empty, cm(0) throws, the exception is swallowed and the field stays Nothing, so the
  ''' next read tries again.
  ''' </summary>
  Public Property ContactObject As Contact
    Get
      ' A ContactID of 0 or less never triggers a lookup, so the getter returns Nothing unless a
      ' contact was assigned through the setter.
      If (_contactObject Is Nothing) AndAlso (ContactID > 0) Then
        Dim cm As ContactManager = New ContactManager(ContactID, ContactManager.ID_Type.ContactID, -1)
        Try
          _contactObject = cm(0)
        Catch ex As Exception

        End Try
      End If
      Return _contactObject
    End Get
    Set(value As Contact)
      _contactObject = value
    End Set
  End Property

  ''' <summary>
  ''' Raised by the Completed setter after the completion state really changes, and by
  ''' RaiseProjectCompletedChanged for callers inside the assembly.
  ''' </summary>
  Public Event ProjectCompletedChanged(ByRef p As Project)

  ''' <summary>
  ''' Set by the ContactID, Year, DescriptionID, ProjectAlias and ContactName setters. No member of
  ''' this class clears it.
  ''' </summary>
  Public Property AssignmentReminderNeedsUpdate As Boolean = False

  ''' <summary>
  ''' Set by every setter whose value feeds reminders: status, manager, alias, due and extension
  ''' dates, actual hours and the reminder settings. This class never resets it.
  ''' </summary>
  Public Property ReminderNeedsUpdated As Boolean = False

  ''' <summary>
  ''' Set when the alias, current status, due date or either extension due date changes.
  ''' </summary>
  Public Property PortalNeedsUpdate As Boolean = False

  ''' <summary>
  ''' The Year and ProjectAlias setters assign the result of ProjectHasFiles to this flag. A change
  ''' on a project that has no documents therefore resets it to False, instead of leaving any
  ''' earlier True in place.
  ''' </summary>
  Public Property DocMgmtNeedsUpdate As Boolean = False

  ''' <summary>
  ''' Set only by the ProjectAlias setter. Friend access lets other code in the assembly read and
  ''' reset it.
  ''' </summary>
  Friend AliasHasChanged As Boolean

  ''' <summary>
  ''' Builds "Year - Description - Alias". Year is an Integer, so its text is never empty, and the
  ''' first branch also runs when Year is 0, giving "0 - Description". The alias part is added only
  ''' when the trimmed alias is not empty.
  ''' </summary>
  Public ReadOnly Property DisplayAs() As String
    Get
      Dim strProjYear As String = Trim(Year.ToString)
      Dim strProjectAlias As String = Trim(ProjectAlias)
      ' The description text comes from GetProjectDescriptionByDescID. DisplayAsNoYear and
      ' DisplayAsForTimeCard use DataStoreRepository for the same lookup.
      Dim strProjectDesc As String = Trim(GetProjectDescriptionByDescID(DescriptionID))

      Dim retStr As String = ""

      If strProjYear <> "" Then
        retStr = String.Format("{0} - {1}", strProjYear, strProjectDesc)
      End If
      If strProjectAlias <> "" Then
        retStr = retStr & " - " & strProjectAlias
      End If

      Return retStr
    End Get
  End Property

  ''' <summary>
  ''' The getter narrows the nullable column to an Integer, with 0 for null. The setter returns
  ''' early only when a stored value equals the new one. A null column is always written, even when
  ''' the value is 0, and marks the project changed.
  ''' </summary>
  Public Property PortalID As Integer
    Get
      Return nz(ProjectTable.PortalID, 0L)
    End Get
    Set(value As Integer)
      If ProjectTable.PortalID.HasValue() Then
        If ProjectTable.PortalID.Value() = value Then Exit Property
      End If
      ProjectTable.PortalID = value
      HasChanged = True
    End Set
  End Property

  ''' <summary>
  ''' Defaults to 0 when the column is null. The setter compares through the getter, so assigning 0
  ''' to a null column is treated as no change.
  ''' </summary>
  Public Property ReRunNumber As Short
    Get
      Return nz(ProjectTable.fldProjectReRunNumber, 0)
    End Get
    Set(value As Short)
      If ReRunNumber = value Then Exit Property
      ProjectTable.fldProjectReRunNumber = value
      HasChanged = True
    End Set
  End Property

  ''' <summary>
  ''' Builds "Description - Alias", or only the description when there is no alias. DocumentFolder
  ''' returns this when folder selection 3 is configured.
  ''' </summary>
  Public ReadOnly Property DisplayAsNoYear() As String
    Get
      Dim strProjectAlias As String = Trim(ProjectAlias)
      Dim strProjectDesc As String = Trim(DataStoreRepository.GetProjectDescriptionFromDescID(DescriptionID))

      If strProjectAlias <> "" Then
        strProjectDesc = String.Format("{0} - {1}", strProjectDesc, strProjectAlias)
      End If
      Return strProjectDesc
    End Get
  End Property

  ''' <summary>
  ''' Puts the alias first for time card lists: "Alias - Year - Description". As in DisplayAs, the
  ''' year text is never empty, so with an alias A, year Y and description D the result is "A - Y -
  ''' D".
  ''' </summary>
  Public ReadOnly Property DisplayAsForTimeCard As String
    Get
      Dim strProjectYear As String = Trim(Year.ToString)
      Dim strProjectAlias As String = Trim(ProjectAlias)
      Dim strProjectDesc As String = Trim(DataStoreRepository.GetProjectDescriptionFromDescID(DescriptionID))

      Dim retstr As String = ""
      If strProjectYear <> "" Then
        retstr = String.Format("{0} - {1}", strProjectYear, strProjectDesc)
      Else
        retstr = strProjectDesc
      End If
      If strProjectAlias <> "" Then
        retstr = String.Format("{0} - {1}", strProjectAlias, retstr)
      End If

      Return retstr
    End Get
  End Property

  ''' <summary>
  ''' Unlike the other setters, this one has no equality check, so every assignment marks the
  ''' project changed.
  ''' </summary>
  Public Property ProjectID() As Integer
    Get
      Return nz(ProjectTable.fldProjectID, 0)
    End Get
    Set(ByVal value As Integer)
      ProjectTable.fldProjectID = value
      HasChanged = True
    End Set
  End Property

  ''' <summary>
  ''' The project's contact. Changing it marks the change Major and also rewrites the stored contact
  ''' name.
  ''' </summary>
  Public Property ContactID() As Integer
    Get
      Return nz(ProjectTable.fldProjectContactID, 0)
    End Get
    Set(ByVal value As Integer)
      ' Everything below runs only when the value really changes, so setting the same contact
      ' again reloads nothing.
      If ContactID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectContactID = value
        AssignmentReminderNeedsUpdate = True
        ' ContactID is read after the column was written, so the manager loads the new contact.
        Using cm As New ContactManager(New List(Of Integer) From {ContactID})
          If cm.Count > 0 Then
            ' The full name "First Last" is limited to 50 characters before trimming. A
            ' 55-character name keeps its first 50 characters, then loses any trailing space. If
            ' no contact is found, ContactName keeps its old value.
            If (cm(0).FirstName & " " & cm(0).LastName).Length > 50 Then
              ContactName = (cm(0).FirstName & " " & cm(0).LastName).Substring(0, 50).Trim
            Else
              ContactName = (cm(0).FirstName & " " & cm(0).LastName).Trim
            End If
          End If
        End Using

        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Location of the current status, copied from the open status row by the shared
  ''' SetCurrentStatus.
  ''' </summary>
  Public Property StatusLocationID() As Integer
    Get
      Return nz(ProjectTable.fldCurrentStatusLocationID, 0)
    End Get
    Set(ByVal value As Integer)
      If StatusLocationID <> value Then
        ProjectTable.fldCurrentStatusLocationID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter assigns to the property name instead of using Return. A year change marks the
  ''' change Major, flags assignment reminders for renewal and sets DocMgmtNeedsUpdate to whether
  ''' documents exist.
  ''' </summary>
  Public Property Year() As Integer
    Get
      Year = nz(ProjectTable.fldProjectYear, 0)
    End Get
    Set(ByVal value As Integer)
      If Year <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectYear = value
        HasChanged = True
        AssignmentReminderNeedsUpdate = True
        DocMgmtNeedsUpdate = ProjectHasFiles()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Changing the description does more than any other setter. It writes the column first, because
  ''' SetReminderValues and the AutoPopulate* lookups read DescriptionID and must see the new value.
  ''' </summary>
  Public Property DescriptionID() As Integer
    Get
      Return nz(ProjectTable.fldProjectDescriptionID, 0)
    End Get
    Set(ByVal value As Integer)
      If DescriptionID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectDescriptionID = value
        AssignmentReminderNeedsUpdate = True
        HasChanged = True

        ' Reapplies the new description's reminder and priority defaults, or the company defaults
        ' when the description has none.
        SetReminderValues()

        ' When the new description auto-populates, PromisedDate is recalculated and replaces any
        ' existing value. The DueDate and ReceivedDate setters fill it only when it is empty.
        If AutoPopulatePromisedDate() Then
          Select Case AutoPopulatePeriod()
            ' Period 1 counts back from the due date. With a due date D and 10 days configured,
            ' PromisedDate becomes D minus 10 days, at midnight.
            Case 1
              If DueDate.HasValue() Then
                PromisedDate = DueDate.Value.Date.AddDays(AutoPopulateDays() * -1)
              Else
                PromisedDate = Nothing
              End If
            ' Period 0 counts forward from the received date. With a received date R and 10 days,
            ' PromisedDate becomes R plus 10 days. A missing source date, or any other period,
            ' clears PromisedDate.
            Case 0
              If ReceivedDate.HasValue() Then
                PromisedDate = ReceivedDate.Value.Date.AddDays(AutoPopulateDays())
              Else
                PromisedDate = Nothing
              End If
            Case Else
              PromisedDate = Nothing
          End Select
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The alias also appears in the display strings, the duplicate checks and the description row,
  ''' so changing it sets every dirty flag.
  ''' </summary>
  Public Property ProjectAlias() As String
    Get
      Return nz(ProjectTable.fldProjectAlias, "")
    End Get
    Set(ByVal value As String)
      If ProjectAlias <> value Then
        ChangeSeverity = SeverityLevel.Major
        ' The new value is compared before it is cut to 50 characters. A longer value whose first
        ' 50 characters match the stored alias is still written and flagged as a change.
        If value.Length > 50 Then value = value.Substring(0, 50)
        ProjectTable.fldProjectAlias = value
        AliasHasChanged = True
        HasChanged = True
        ReminderNeedsUpdated = True
        AssignmentReminderNeedsUpdate = True
        PortalNeedsUpdate = True
        DocMgmtNeedsUpdate = Me.ProjectHasFiles()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Project manager id. ProjectManagerString and the related name properties read it, and
  ''' CreateAlertEvent uses it to open an activity manager when none is passed in.
  ''' </summary>
  Public Property EmployeeID() As Integer
    Get
      Return nz(ProjectTable.fldProjectEmployeeID, 0)
    End Get
    Set(ByVal value As Integer)
      If EmployeeID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectEmployeeID = value
        HasChanged = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Project lead id, read by the ProjectLead* name properties and the second half of
  ''' ProjectManagerStaffString.
  ''' </summary>
  Public Property StaffInChargeID() As Integer
    Get
      Return nz(ProjectTable.StaffInChargeID, 0)
    End Get
    Set(ByVal value As Integer)
      If StaffInChargeID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.StaffInChargeID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Changes to Type mark the project changed but leave ChangeSeverity as it is.
  ''' </summary>
  Public Property Type() As Integer
    Get
      Return nz(ProjectTable.fldProjectType, 0)
    End Get
    Set(ByVal value As Integer)
      If Type <> value Then
        ProjectTable.fldProjectType = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Although the type is nullable, the getter never returns Nothing, and the setter stores 0 for
  ''' Nothing. Null and 0 therefore mean the same here, and setting Nothing on a 0 value is not a
  ''' change.
  ''' </summary>
  Public Property WorkCodeID() As Integer?
    Get
      Return nz(ProjectTable.fldProjectRateID, 0)
    End Get
    Set(ByVal value As Integer?)
      If WorkCodeID <> nz(value, 0) Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectRateID = nz(value, 0)
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Runs a lookup in valTblWorkCodes on every read. A work code of 0 or less returns an empty
  ''' string without a query.
  ''' </summary>
  Public ReadOnly Property WorkCodeDesc As String
    Get
      Dim desc As String
      If WorkCodeID > 0 Then
        desc = nz(DLookup("fldWorkCodeDesc", "valTblWorkCodes", "fldWorkCodeID = " & WorkCodeID), "")
      Else
        desc = ""
      End If
      Return desc
    End Get
  End Property

  ''' <summary>
  ''' Holds the status description id of the current status. 0 means no current status, and
  ''' CreateProject starts a project at 1, which StatusDescription shows as "Unprocessed".
  ''' </summary>
  Public Property CurrentStatusID() As Integer
    Get
      Return nz(ProjectTable.fldProjectCurrentStatusID, 0)
    End Get
    Set(ByVal value As Integer)
      If CurrentStatusID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectCurrentStatusID = value
        HasChanged = True
        ChangeSeverity = SeverityLevel.Major
        PortalNeedsUpdate = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Completion has side effects, so the setter below follows a fixed order: normalise null,
  ''' confirm uncompleting, write the flag, then adjust status, date and completer.
  ''' </summary>
  Public Property Completed() As Boolean
    Get
      Return nz(ProjectTable.fldProjectCompleted, False)
    End Get
    Set(ByVal value As Boolean)
      ' A null column becomes False first so the comparisons below work on a value. This write
      ' does not set HasChanged.
      If ProjectTable.fldProjectCompleted Is Nothing Then
        ProjectTable.fldProjectCompleted = New Boolean?(False)
      End If
      If Completed <> value Then
        ' Uncompleting asks the user for confirmation with a message box. Answering No turns value
        ' back to True, so the second comparison finds no change and nothing is written.
        If Not value AndAlso MsgBox(String.Format("You are about to uncomplete {0} for {1}. Are you sure?", ProjectDescription(), CompanyName), MsgBoxStyle.YesNo + MsgBoxStyle.Question, "PelriNor™") = MsgBoxResult.No Then
          value = True
        End If
      End If
      If Completed <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectCompleted = value
        ReminderNeedsUpdated = True
        HasChanged = True
        ' Completing clears the current status and stamps the current time and the employee from
        ' MyNamespace.EmployeeID as completer.
        If value Then
          CurrentStatusID = 0
          CompletedDate = DateTime.Now()
          CompletedByID = MyNamespace.EmployeeID
        Else
          ' Uncompleting recalculates the current status through the shared overload, which loads
          ' and saves its own copy of the project by id. This instance's status fields are not
          ' changed by that call.
          SetCurrentStatus(ProjectID, 0)
          CompletedDate = New Date?
          CompletedByID = 0
        End If
        ' Passes this instance ByRef to handlers, and only after the change has been written.
        RaiseEvent ProjectCompletedChanged(Me)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Free-text notes. CreateAlertEvent copies them into each alert event's Notes.
  ''' </summary>
  Public Property Notes() As String
    Get
      Return nz(ProjectTable.fldProjectNote, "")
    End Get
    Set(ByVal value As String)
      If Notes <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectNote = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Denormalised contact name. The ContactID setter keeps it in step with the contact, and any
  ''' change flags assignment reminders for renewal.
  ''' </summary>
  Public Property ContactName() As String
    Get
      Return nz(ProjectTable.fldProjectContact, "")
    End Get
    Set(ByVal value As String)
      If Me.ContactName <> value Then
        AssignmentReminderNeedsUpdate = True
        ProjectTable.fldProjectContact = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Fiscal year end is kept only in this field and has no column in ProjectTable, so it is not
  ''' part of the row.
  ''' </summary>
  Private _FYEnding As Date
  Public Property FYEnding() As Date
    Get
      ' The getter returns NullDate whenever the field holds a value that IsStupidDate rejects.
      ' The setter ignores such values.
      If IsStupidDate(nz(_FYEnding, NullDate)) Then Return NullDate Else Return nz(_FYEnding, NullDate)
    End Get
    Set(ByVal value As Date)
      If Not IsStupidDate(value) Then
        If FYEnding <> value Then
          _FYEnding = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Another name for DisplayAs. CreateAlertEvent appends it to every alert description, and
  ''' ProjectDescription uses it for type-2 companies.
  ''' </summary>
  Public ReadOnly Property Description() As String
    Get
      Return DisplayAs
    End Get
  End Property

  Private _reportDescription As String = ""
  ''' <summary>
  ''' Caches the first non-empty lookup from tblProjectDescriptions, keyed by Identity. An empty
  ''' result is not cached, so it is queried again on the next read.
  ''' </summary>
  Public ReadOnly Property ReportDescription() As String
    Get
      If String.IsNullOrEmpty(_reportDescription) Then
        _reportDescription = nz(DLookup("fldProjectDescription", "tblProjectDescriptions", String.Format("fldProjectID = {0}", Identity)), "")
      End If
      Return _reportDescription
    End Get
  End Property

  ''' <summary>
  ''' The document folder name depends on the company setting: 3 gives the name without the year, 2
  ''' gives the name with the year, and any other value gives an empty string.
  ''' </summary>
  Public ReadOnly Property DocumentFolder() As String
    Get
      If MyCompany.DocumentManageFoldersSelection = 3 Then
        DocumentFolder = DisplayAsNoYear
      ElseIf MyCompany.DocumentManageFoldersSelection = 2 Then
        DocumentFolder = DisplayAs
      Else
        DocumentFolder = ""
      End If
    End Get
  End Property

  Public ReadOnly Property DescriptionOnly() As String
    Get
      ' Description text only, with no year or alias. ProjectDescNoYear returns the same text.
      Return Trim(GetProjectDescriptionByDescID(DescriptionID))
    End Get
  End Property

  Public ReadOnly Property CreatedByInitials() As String
    Get
      ' Looks up the creator's initials on every read. ModifiedByInitials and CompletedByInitials
      ' work the same way.
      Return GetStaffInitials(CreatedBy)
    End Get
  End Property

  ''' <summary>
  ''' Finds the loaded status relation whose status description matches CurrentStatusID and returns
  ''' its note. A current status of 0, missing relations or no match each give an empty string.
  ''' </summary>
  Public ReadOnly Property StatusNote() As String
    Get
      If CurrentStatusID <> 0 Then
        If ProjectTable.tblProjectStatusRelations IsNot Nothing Then
          If ProjectTable.tblProjectStatusRelations.Count > 0 Then
            ' FirstOrDefault takes the first match in the loaded collection, so when the same
            ' description appears more than once only the first note is shown.
            Dim CurrentProjectStatus As tblProjectStatusRelation = (From x In ProjectTable.tblProjectStatusRelations Where x.tblProjectStatus.fldStatusDescriptionID = CurrentStatusID).FirstOrDefault()
            If CurrentProjectStatus IsNot Nothing Then
              Return nz(CurrentProjectStatus.tblProjectStatus.fldStatusNote, "")
            Else
              Return ""
            End If
          Else
            Return ""
          End If
        Else
          Return ""
        End If
      Else
        Return ""
      End If

    End Get
  End Property

  ''' <summary>
  ''' Produces the status label shown in lists: "Complete", "Unprocessed", "No Current Status", or
  ''' the current status name.
  ''' </summary>
  Public ReadOnly Property StatusDescription() As String
    Get
      If Completed Then
        Return "Complete"
      End If
      If Not Completed Then
        If CurrentStatusID <> 0 Then
          Dim returnVal As String = ""

          ' Counts assignable status rows for the current description that have a begin date. A
          ' null begin date becomes the '12/31/2400' marker and is excluded, so statuses that have
          ' not started do not count.
          Dim Sql As String = _
            String.Format("SELECT COUNT(fldProjectStatusID) FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID WHERE fldProjectID = {0} AND fldStatusDescriptionID = {1} AND ISNULL(fldStatusBeginDate, '12/31/2400') <> '12/31/2400' AND CanAssign = 1", ProjectID, CurrentStatusID)

          Dim CanAssign As Integer = 0
          ' If the count query fails, CanAssign stays 0, so the label becomes "No Current Status"
          ' or "Unprocessed" instead of an error.
          Try
            CanAssign = CInt(ScalarConnection.RunScalar(Sql))
          Catch ex As Exception
          End Try

          ' Status ids of 1 or less are shown as "Unprocessed". Above 1, the status name is shown
          ' only when at least one started, assignable row exists. For example, id 4 with a count
          ' of 2 shows the name of status 4, and id 4 with a count of 0 shows "No Current Status".
          If CurrentStatusID > 1 Then
            If CanAssign > 0 Then
              Sql = String.Format("SELECT fldProjectStatusDesc FROM valtblProjectStatuses WHERE fldProjectStatusDescID = {0}", CurrentStatusID)
              returnVal = CStr(ScalarConnection.RunScalar(Sql))
            Else
              returnVal = "No Current Status"
            End If
          Else
            returnVal = "Unprocessed"
          End If

          Return returnVal
        Else
          ' When there is no current status, the label depends on whether the project has any
          ' assignable status relation at all.
          If nz(DLookup("Count(fldID)", "tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID", "CanAssign = 1 AND fldProjectID = " & ProjectID), 0) > 0 Then
            Return String.Format("{0}", "No Current Status")
          Else
            Return String.Format("{0}", "Unprocessed")
          End If
        End If
      End If
      Return "Complete"
    End Get
  End Property

  ''' <summary>
  ''' For an open project with a current status, returns the first unfinished, started, assignable
  ''' status as "Employee - Location - mm/dd/yyyy". The location and end date parts are left out
  ''' when they are empty. A completed project returns its completed date text instead.
  ''' </summary>
  Public ReadOnly Property StatusLocation() As String
    Get
      If Not Completed Then
        If CurrentStatusID <> 0 Then
          ' Style 101 in CONVERT formats the end date as mm/dd/yyyy. The following CAST to CHAR
          ' pads the text with spaces, which the Trim at the Return removes.
          Dim Sql As String = String.Format("SELECT TOP 1 CASE ISNULL(L.fldLocationDesc,'') WHEN '' THEN  CASE ISNULL(S.fldStatusEndDate,'') WHEN '' THEN E.FirstInitialLastName Else E.FirstInitialLastName + ' - ' + CAST(CONVERT(VARCHAR(10), S.fldStatusEndDate, 101) AS CHAR) End" & _
                                            " Else CASE ISNULL(S.fldStatusEndDate,'') WHEN '' THEN E.FirstInitialLastName + ' - ' + ISNULL(L.fldLocationDesc,'') ELSE E.FirstInitialLastName + ' - ' + ISNULL(L.fldLocationDesc,'') + ' - ' + CAST(CONVERT(VARCHAR(10), S.fldStatusEndDate, 101) AS CHAR) End" & _
                                            " End" & _
                                            " FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID LEFT JOIN valTblLocation L ON L.fldLocationID = S.fldStatusLocationID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID" & _
                                            " WHERE ISNULL(fldStatusCompleted, 0) = 0 AND CanAssign = 1 AND fldProjectID = {0} AND ISNULL(fldStatusBeginDate, '12/31/2400') <> '12/31/2400' ORDER BY ISNULL(fldStatusBeginDate, '12/31/2400'), fldStatusEndDate, fldStatusID", ProjectID)
          Dim info As String = ""
          ' A query error is shown to the user unless Utility.DisableUI is set, and is always
          ' passed to HandleExceptionXML. The property then returns an empty string.
          Try
            info = CStr(ScalarConnection.RunScalar(Sql))
          Catch ex As Exception
            If Not Utility.DisableUI Then MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error in Status Location")
            HandleExceptionXML(ex)
          End Try

          Return Trim(info)
        Else
          Return ""
        End If
      Else
        Return CompletedDateString
      End If
    End Get
  End Property

  ''' <summary>
  ''' This group of properties turns the manager id (EmployeeID) or the lead id (StaffInChargeID)
  ''' into initials, full name or first-initial-last-name, with one lookup per read.
  ''' </summary>
  Public ReadOnly Property ProjectManagerString() As String
    Get
      Return GetStaffInitials(EmployeeID)
    End Get
  End Property

  Public ReadOnly Property ProjectLeadString() As String
    Get
      Return GetStaffInitials(StaffInChargeID)
    End Get
  End Property

  Public ReadOnly Property ProjectManagerFullName() As String
    Get
      Return GetStaffFullName(EmployeeID)
    End Get
  End Property

  Public ReadOnly Property ProjectLeadFullName() As String
    Get
      Return GetStaffFullName(StaffInChargeID)
    End Get
  End Property

  Public ReadOnly Property ProjectManagerFirstInitialLastName() As String
    Get
      Return GetStaffFirstInitialLastName(EmployeeID)
    End Get
  End Property

  Public ReadOnly Property ProjectLeadFirstInitialLastName() As String
    Get
      Return GetStaffFirstInitialLastName(StaffInChargeID)
    End Get
  End Property

  Public ReadOnly Property ProjectDescNoYear() As String
    Get
      Return Trim(GetProjectDescriptionByDescID(DescriptionID))
    End Get
  End Property

  Public ReadOnly Property BillingManagerFirstInitialLastName() As String
    Get
      ' ContactObject is used without a Nothing check, so this and
      ' AccountManagerFirstInitialLastName need a contact that loads. A ContactID of 0 or a failed
      ' lookup leaves ContactObject as Nothing here.
      Return ContactObject.BillingManagerFirstInitialLastName()
    End Get
  End Property

  Public ReadOnly Property AccountManagerFirstInitialLastName() As String
    Get
      Return ContactObject.AccountManagerFirstInitialLastName()
    End Get
  End Property

  ''' <summary>
  ''' Joins the manager and lead labels with six spaces. With both ids set the result is "Proj Mgr -
  ''' X      Proj Lead - Y". With only the lead set it is "Proj Lead - Y" and has no leading spaces.
  ''' </summary>
  Public ReadOnly Property ProjectManagerStaffString() As String
    Get
      Dim retstr As String = ""
      If EmployeeID > 0 Then retstr = String.Format("Proj Mgr - {0}", GetStaffFirstInitialLastName(EmployeeID))
      ' A string comparison with "" is True for any non-empty string, so the separator is added
      ' only after a manager label.
      If retstr > "" Then retstr += "      "
      If StaffInChargeID > 0 Then retstr += String.Format("Proj Lead - {0}", GetStaffFirstInitialLastName(StaffInChargeID))
      Return retstr
    End Get
  End Property

  ''' <summary>
  ''' Together with Project2ndExtention, decides which due date DueDateManage, ProjectDueDate and
  ''' DueDateText treat as active. The second extension takes priority over the first.
  ''' </summary>
  Public Property Project1stExtention() As Boolean
    Get
      Return nz(ProjectTable.fldProject1stExtention, False)
    End Get
    Set(ByVal value As Boolean)
      If Project1stExtention <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProject1stExtention = value
        HasChanged = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  Public Property Project2ndExtention() As Boolean
    Get
      Return nz(ProjectTable.fldProject2ndExtention, False)
    End Get
    Set(ByVal value As Boolean)
      If Project2ndExtention <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProject2ndExtention = value
        HasChanged = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Completion timestamp. The Completed setter writes it, and that setter also sets HasChanged, so
  ''' this setter does not.
  ''' </summary>
  Public Property CompletedDate() As DateTime?
    Get
      Return ProjectTable.fldProjectCompleteDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        ' A lifted <> gives Nothing when either side is null, so the Xor test is what catches a
        ' change from null to a value or back.
        If (CompletedDate <> value) Or (CompletedDate Is Nothing Xor value Is Nothing) Then
          ChangeSeverity = SeverityLevel.Major
          If (value.HasValue) Then
            ' Dates on or before 1900-01-01, and NullDate, are stored as null instead of as
            ' values.
            If (value <= (New DateTime(1900, 1, 1))) Or (value = NullDate) Then
              value = New Date?
            End If
          End If
          ProjectTable.fldProjectCompleteDate = value
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' A null priority reads as 3, which is also the value CreateAlertEvent falls back to.
  ''' </summary>
  Public Property Priority() As Integer?
    Get
      If ProjectTable.fldPriority.HasValue Then
        Return ProjectTable.fldPriority
      Else
        Return 3
      End If
    End Get
    Set(ByVal val As Integer?)
      If Priority <> val Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldPriority = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Looks up the company name from the contact on every read. The uncomplete prompt and the alert
  ''' events use it.
  ''' </summary>
  Public ReadOnly Property CompanyName() As String
    Get
      Return GetCompanyName(ContactID)
    End Get
  End Property

  ''' <summary>
  ''' Employee of the current status, copied by SetCurrentStatus. AssignedStaff shows this employee
  ''' while a current status exists.
  ''' </summary>
  Public Property CurrentStatusRepID() As Integer
    Get
      Return nz(ProjectTable.fldCurrentStatusRepID, 0)
    End Get
    Set(ByVal value As Integer)
      If CurrentStatusRepID <> value Then
        ProjectTable.fldCurrentStatusRepID = value
        HasChanged = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' This setter writes the column without setting HasChanged or ChangeSeverity.
  ''' </summary>
  Public Property CurrentStatusCreatedByID() As Integer
    Get
      Return nz(ProjectTable.fldCurrentStatusCreatedByID, 0)
    End Get
    Set(ByVal value As Integer)
      If CurrentStatusCreatedByID <> value Then
        ProjectTable.fldCurrentStatusCreatedByID = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Runs the queries of both StatusDescription and StatusLocation. If the location is empty, Trim
  ''' removes the trailing space.
  ''' </summary>
  Public ReadOnly Property SummaryCurrentStatus() As String
    Get
      Return Trim(String.Format("{0} {1}", StatusDescription, StatusLocation))
    End Get
  End Property

  ''' <summary>
  ''' Returns an empty string while there is no current status, even if CurrentStatusRepID still
  ''' holds an id.
  ''' </summary>
  Public ReadOnly Property AssignedStaff() As String
    Get
      Dim returnVal As String
      If CurrentStatusID = 0 Then
        returnVal = ""
      Else
        returnVal = GetStaffFirstInitialLastName(CurrentStatusRepID)
      End If
      Return returnVal
    End Get
  End Property

  ''' <summary>
  ''' In-memory selection flag for management views. It is not stored in the row.
  ''' </summary>
  Public Property ManageSelected() As Boolean = False

  ''' <summary>
  ''' The setter compares against the raw column with the same False default as the getter, so null
  ''' and False count as equal.
  ''' </summary>
  Public Property NoAssignmentTimeCardPrompts() As Boolean
    Get
      Return nz(ProjectTable.NoAssignmentTimeCardPrompts, False)
    End Get
    Set(ByVal val As Boolean)
      If nz(ProjectTable.NoAssignmentTimeCardPrompts, False) <> val Then
        ProjectTable.NoAssignmentTimeCardPrompts = val
        HasChanged = True
      End If
    End Set
  End Property

  Private _CheckListItems As CheckListManager
  ''' <summary>
  ''' Loaded once for the ProjectID current at the first read. The cached list stays after ProjectID
  ''' changes unless a new list is assigned.
  ''' </summary>
  Public Property CheckListItems As CheckListManager
    Get
      If _CheckListItems Is Nothing Then
        _CheckListItems = New CheckListManager(ProjectID, LinqLayer.CheckList.TypeEnum.Project)
      End If

      Return _CheckListItems
    End Get
    Set(value As CheckListManager)
      _CheckListItems = value
    End Set
  End Property

  Private _statuses As List(Of ProjectAssignment)
  Private _statChecked As Date = #1/1/1970#
  ''' <summary>
  ''' Reloads the assignment list when the cache is missing or more than one second old, so several
  ''' reads within a second share one query. The field's starting value makes the first read always
  ''' load.
  ''' </summary>
  Public ReadOnly Property AvailableStatuses As List(Of ProjectAssignment)
    Get
      If (_statuses Is Nothing) OrElse (_statChecked < Date.Now.AddSeconds(-1)) Then
        _statuses = New ProjectAssignmentManager(ProjectID, False)
        _statChecked = Date.Now
      End If
      Return _statuses
    End Get
  End Property

  Private _docs As DocumentManager
  ''' <summary>
  ''' Loaded once for the ProjectID current at the first read, and never reloaded afterwards.
  ''' </summary>
  Public ReadOnly Property Documents As DocumentManager
    Get
      If _docs Is Nothing Then
        _docs = New DocumentManager(ProjectID, DocumentManager.IDType.ProjectID)
      End If
      Return _docs
    End Get
  End Property

#End Region

#Region "New Code"
  Public ReadOnly Property ModifiedByInitials() As String
    Get
      Return GetStaffInitials(ModifiedBy)
    End Get
  End Property

  Public ReadOnly Property CreatedDateString() As String
    Get
      ' Returns an empty string for the NullDate marker and the short date ("d" format) otherwise.
      ' ModifiedDateString follows the same rule.
      If CreatedDate = NullDate Then
        Return ""
      Else
        Return CreatedDate.ToString("d")
      End If
    End Get
  End Property

  Public ReadOnly Property CompletedDateString() As String
    Get
      ' Returns an empty string for a null completed date and the short date otherwise.
      If CompletedDate Is Nothing Then
        Return ""
      Else
        Return CompletedDate.Value.ToString("d")
      End If
    End Get
  End Property

  Public ReadOnly Property CompletedByInitials() As String
    Get
      Return GetStaffInitials(CompletedByID)
    End Get
  End Property

  Public ReadOnly Property ModifiedDateString() As String
    Get
      If ModifiedDate = NullDate Then
        Return ""
      Else
        Return ModifiedDate.ToString("d")
      End If
    End Get
  End Property

  ''' <summary>
  ''' CreatedBy and CreatedByID read and write the same column, fldProjectCreatedByID, so setting
  ''' either changes both.
  ''' </summary>
  Public Property CreatedBy() As Integer
    Get
      Return nz(ProjectTable.fldProjectCreatedByID, 0)
    End Get
    Set(ByVal value As Integer)
      If CreatedBy <> value Then
        ProjectTable.fldProjectCreatedByID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The date-only creation value. The setter ignores values rejected by IsStupidDate, and a null
  ''' column reads as NullDate.
  ''' </summary>
  Public Property CreatedDate() As DateTime
    Get
      Return nz(ProjectTable.fldCreatedDate, NullDate)
    End Get
    Set(ByVal value As Date)
      If Not IsStupidDate(value) Then
        If CreatedDate <> value Then
          ProjectTable.fldCreatedDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The full creation timestamp, stored separately from CreatedDate with the same rules.
  ''' </summary>
  Public Property CreatedDateTime() As DateTime
    Get
      Return nz(ProjectTable.fldCreatedDateTime, NullDate)
    End Get
    Set(ByVal value As Date)
      If Not IsStupidDate(value) Then
        If CreatedDateTime <> value Then
          ProjectTable.fldCreatedDateTime = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public Property CreatedByID() As Integer
    Get
      Return nz(ProjectTable.fldProjectCreatedByID, 0)
    End Get
    Set(ByVal value As Integer)
      If CreatedByID <> value Then
        ProjectTable.fldProjectCreatedByID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Modification date. A null column reads as NullDate, which ModifiedDateString shows as an empty
  ''' string.
  ''' </summary>
  Public Property ModifiedDate() As DateTime
    Get
      Return nz(ProjectTable.fldModifiedDate, NullDate)
    End Get
    Set(ByVal value As Date)
      If Not IsStupidDate(value) Then
        If ModifiedDate <> value Then
          ProjectTable.fldModifiedDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public Property ModifiedBy() As Integer
    Get
      Return nz(ProjectTable.fldModifiedBy, 0)
    End Get
    Set(ByVal value As Integer)
      If ModifiedBy <> value Then
        ProjectTable.fldModifiedBy = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Set to the current employee by completing and to 0 by uncompleting.
  ''' </summary>
  Public Property CompletedByID() As Integer
    Get
      Return nz(ProjectTable.fldProjectCompleteRepID, 0)
    End Get
    Set(ByVal value As Integer)
      If CompletedByID <> value Then
        ProjectTable.fldProjectCompleteRepID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' These four properties run their query on every read, and each returns an empty string when no
  ''' completed status exists.
  ''' </summary>
  Public ReadOnly Property LastStatusInitials As String
    Get
      Return GetLastStatusInitials()
    End Get
  End Property

  Public ReadOnly Property LastStatusDate As String
    Get
      Return GetLastStatusDate()
    End Get
  End Property

  Public ReadOnly Property LastStatusDesc As String
    Get
      Return GetLastStatusDesc()
    End Get
  End Property

  Public ReadOnly Property LastStatusTime As String
    Get
      Return GetLastStatusTime()
    End Get
  End Property

  ''' <summary>
  ''' The reminder and alert settings below come from the project description or the company
  ''' defaults through SetReminderValues. Each setter sets ReminderNeedsUpdated only on a real
  ''' change.
  ''' </summary>
  Public Property ReminderOn As Boolean
    Get
      Return nz(ProjectTable.fldProjectReminderOn, False)
    End Get
    Set(value As Boolean)
      If ReminderOn <> value Then
        ProjectTable.fldProjectReminderOn = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ReminderValue As Integer
    Get
      Return nz(ProjectTable.fldProjectReminderValue, 0)
    End Get
    Set(ByVal value As Integer)
      If ReminderValue <> value Then
        ProjectTable.fldProjectReminderValue = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property Popup As Boolean
    Get
      Return nz(ProjectTable.fldProjectPopup, False)
    End Get
    Set(value As Boolean)
      If Popup <> value Then
        ProjectTable.fldProjectPopup = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property PopupValue As Integer
    Get
      Return nz(ProjectTable.fldProjectPopupValue, 0)
    End Get
    Set(ByVal value As Integer)
      If PopupValue <> value Then
        ProjectTable.fldProjectPopupValue = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property NotUnprocessedOn As Boolean
    Get
      Return nz(ProjectTable.fldProjectStatusNotUnprocessedPopupOn, False)
    End Get
    Set(value As Boolean)
      If NotUnprocessedOn <> value Then
        ProjectTable.fldProjectStatusNotUnprocessedPopupOn = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Reading this property when the column is null writes the default of 5 into the row without
  ''' setting HasChanged. The setter treats null as 5, so assigning 5 to a null column does nothing.
  ''' </summary>
  Public Property NotUnprocessedPopupDays As Integer
    Get
      If _ProjectTable.NotUnprocessedPopupDays Is Nothing Then _ProjectTable.NotUnprocessedPopupDays = 5
      Return _ProjectTable.NotUnprocessedPopupDays
    End Get
    Set(ByVal value As Integer)
      If (value <> nz(_ProjectTable.NotUnprocessedPopupDays, 5)) Then
        _ProjectTable.NotUnprocessedPopupDays = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property NotUnprocessedTaskListOn As Boolean
    Get
      Return nz(ProjectTable.fldProjecStatustNotUnprocessedTaskListOn, False)
    End Get
    Set(value As Boolean)
      If NotUnprocessedTaskListOn <> value Then
        ProjectTable.fldProjecStatustNotUnprocessedTaskListOn = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter writes a default of 5 into a null column just as NotUnprocessedPopupDays does. The
  ''' setter, however, writes any value into a null column, including 5, and marks the project
  ''' changed.
  ''' </summary>
  Public Property NotUnprocessedActivityListDays As Integer
    Get
      If _ProjectTable.NotUnprocessedActivityListDays Is Nothing Then _ProjectTable.NotUnprocessedActivityListDays = 5
      Return _ProjectTable.NotUnprocessedActivityListDays
    End Get
    Set(ByVal value As Integer)
      If _ProjectTable.NotUnprocessedActivityListDays IsNot Nothing Then
        If value <> _ProjectTable.NotUnprocessedActivityListDays Then
          _ProjectTable.NotUnprocessedActivityListDays = value
          HasChanged = True
        End If
      ElseIf _ProjectTable.NotUnprocessedActivityListDays Is Nothing Then
        _ProjectTable.NotUnprocessedActivityListDays = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property UnprocessedOn As Boolean
    Get
      Return nz(ProjectTable.fldProjectStatusUnprocessedPopupOn, False)
    End Get
    Set(value As Boolean)
      If UnprocessedOn <> value Then
        ProjectTable.fldProjectStatusUnprocessedPopupOn = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property UnprocessedTaskListOn As Boolean
    Get
      Return nz(ProjectTable.fldProjecStatustUnprocessedTaskListOn, False)
    End Get
    Set(value As Boolean)
      If UnprocessedTaskListOn <> value Then
        ProjectTable.fldProjecStatustUnprocessedTaskListOn = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Value paired with UnprocessedOn. The unit is defined by the reminder code that reads it.
  ''' </summary>
  Public Property UnprocessedValue() As Integer
    Get
      Return nz(ProjectTable.fldProjectStatusUnprocessedPopupValue, 0)
    End Get
    Set(ByVal value As Integer)
      If UnprocessedValue <> value Then
        ProjectTable.fldProjectStatusUnprocessedPopupValue = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  Public Property UnprocessedTaskListValue() As Integer
    Get
      Return nz(ProjectTable.fldProjecStatustUnprocessedTaskListValue, 0)
    End Get
    Set(ByVal value As Integer)
      If UnprocessedTaskListValue <> value Then
        ProjectTable.fldProjecStatustUnprocessedTaskListValue = value
        ReminderNeedsUpdated = True
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The base due date. Setting it can clear it, remember the previous date and fill PromisedDate.
  ''' </summary>
  Public Property DueDate() As DateTime?
    Get
      Return ProjectTable.fldProjectDueDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        ' A value equal to NullDate is ignored entirely, so the due date cannot be set to that
        ' marker. Nothing still passes and clears the date.
        If Not value.HasValue OrElse value.Value <> NullDate Then
          If value.HasNullValue Then value = Nothing
          If (DueDate.HasValue Xor value.HasValue) OrElse (value <> DueDate) Then
            ChangeSeverity = SeverityLevel.Major
            ' When the date is cleared, the previous due date is kept in OldDueDate, which exists
            ' only in memory.
            If value Is Nothing Then OldDueDate = DueDate
            ProjectTable.fldProjectDueDate = value
            HasChanged = True
            ReminderNeedsUpdated = True
            PortalNeedsUpdate = True
            ' Fills PromisedDate only when it is empty and the description uses period 1. For
            ' example, a due date D with 7 days configured gives D minus 7 days. A promised date
            ' that already exists is kept.
            If AutoPopulatePromisedDate() Then
              If value.HasValue Then
                If AutoPopulatePeriod() = 1 Then
                  If Not PromisedDate.HasValue Then
                    PromisedDate = value.Value.Date.AddDays(AutoPopulateDays() * -1)
                  End If
                End If
              End If
            End If
          End If
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Due date used while only the first extension is active. It triggers the same portal and
  ''' reminder flags as DueDate, but not the promised-date fill.
  ''' </summary>
  Public Property FirstExtentionDueDate() As DateTime?
    Get
      Return ProjectTable.fldProject1stExtentionDueDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value.HasNullValue Then value = Nothing
        If (FirstExtentionDueDate.HasValue Xor value.HasValue) OrElse (FirstExtentionDueDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject1stExtentionDueDate = value
          HasChanged = True
          PortalNeedsUpdate = True
          ReminderNeedsUpdated = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Due date used while the second extension is active. It has the same rules as
  ''' FirstExtentionDueDate.
  ''' </summary>
  Public Property SecondExtentionDueDate() As DateTime?
    Get
      Return ProjectTable.fldProject2ndExtentionDueDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value.HasNullValue Then value = Nothing
        If (SecondExtentionDueDate.HasValue Xor value.HasValue) OrElse (SecondExtentionDueDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject2ndExtentionDueDate = value
          HasChanged = True
          PortalNeedsUpdate = True
          ReminderNeedsUpdated = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter turns the legacy markers 1970-01-01 and 1900-01-01 into null and sets HasChanged,
  ''' so simply reading the property can mark the project changed.
  ''' </summary>
  Public Property ReceivedDate() As DateTime?
    Get
      If ProjectTable.fldProjectReceivedDate = #1/1/1970# OrElse ProjectTable.fldProjectReceivedDate = #1/1/1900# Then
        ProjectTable.fldProjectReceivedDate = Nothing
        HasChanged = True
      End If
      Return ProjectTable.fldProjectReceivedDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value.HasNullValue Then value = Nothing
        If (ReceivedDate.HasValue Xor value.HasValue) OrElse (ReceivedDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProjectReceivedDate = value
          HasChanged = True
          If AutoPopulatePromisedDate() Then
            ' Not binds more loosely than <>, so this test means the period equals 0. Only then
            ' does a received date R fill an empty PromisedDate with R plus the configured days.
            If Not AutoPopulatePeriod() <> 0 Then
              If Not PromisedDate.HasValue Then
                If value.HasValue Then
                  PromisedDate = value.Value.Date.AddDays(AutoPopulateDays())
                End If
              End If
            End If
          End If
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Previous due date, kept only in memory when DueDate is cleared. It is not part of the row.
  ''' </summary>
  Private _OldDueDate As Date?
  Public Property OldDueDate() As Date?
    Get
      Return _OldDueDate
    End Get
    Set(ByVal value As Date?)
      If Not IsStupidDate(value) Then
        If (OldDueDate.HasValue Xor value.HasValue) OrElse (OldDueDate <> value) Then
          _OldDueDate = value
        End If
      End If
    End Set
  End Property

  Public Property DueDateString() As String
    Get
      ' Empty for a null due date or the NullDate marker, and otherwise the short date text.
      If DueDate Is Nothing OrElse DueDate.Value.Date = NullDate Then
        Return ""
      Else
        Return DueDate.Value.ToShortDateString
      End If
    End Get
    Set(ByVal value As String)
      ' Text that TextToDate cannot parse comes back as NullDate. That shows the accepted formats,
      ' unless UI is disabled, and leaves DueDate unchanged.
      Dim tempDate As Date = TextToDate(value)
      If DueDate <> tempDate Then
        If tempDate = NullDate Then
          If Not Utility.DisableUI Then MsgBox("Invalid Date Format." & vbCrLf & vbCrLf & "Accepted Formats : " & vbCrLf & vbTab & _
                                    "12/31/2009" & vbCrLf & vbTab & "12-31-2009" & vbCrLf & _
                                    vbTab & "12/31/09" & vbCrLf & vbTab & "12-31-09")
        Else
          DueDate = tempDate
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns the active due date: the second extension, then the first extension, then the base due
  ''' date.
  ''' </summary>
  Public ReadOnly Property DueDateManage As Date?
    Get
      If Project2ndExtention Then
        Return SecondExtentionDueDate
      ElseIf Project1stExtention Then
        Return FirstExtentionDueDate
      Else
        Return DueDate
      End If
    End Get
  End Property

  ''' <summary>
  ''' Empty for a null date, a date on or before 1900-01-01, or the 1970-01-01 marker.
  ''' FirstExtString and SecondExtString use the same rule.
  ''' </summary>
  Public Property ReceivedDateString() As String
    Get
      If ReceivedDate Is Nothing Then
        Return ""
      ElseIf ReceivedDate.Value <= CDate("1900-1-1") Then
        Return ""
      ElseIf ReceivedDate.Value = CDate("1970-1-1") Then
        Return ""
      Else
        Return ReceivedDate.Value.ToShortDateString()
      End If
    End Get
    Set(ByVal value As String)
      Dim tempDate As Date = TextToDate(value)
      If ReceivedDate <> tempDate Then
        If tempDate = NullDate Then
          If Not Utility.DisableUI Then MsgBox("Invalid Date Format." & vbCrLf & vbCrLf & "Accepted Formats : " & vbCrLf & vbTab & _
                                    "12/31/2009" & vbCrLf & vbTab & "12-31-2009" & vbCrLf & _
                                    vbTab & "12/31/09" & vbCrLf & vbTab & "12-31-09")
        Else
          ReceivedDate = tempDate
        End If
      End If
    End Set
  End Property

  Public Property FirstExtString() As String
    Get
      If FirstExtentionDueDate Is Nothing Then
        Return ""
      ElseIf FirstExtentionDueDate.Value <= CDate("1900-1-1") Then
        Return ""
      ElseIf FirstExtentionDueDate.Value = CDate("1970-1-1") Then
        Return ""
      Else
        Return FirstExtentionDueDate.Value.ToShortDateString()
      End If
    End Get
    Set(ByVal value As String)
      ' Unlike DueDateString, unparsable text is ignored here without a message, and the string
      ' setter cannot clear the date.
      Dim tempDate As Date = TextToDate(value)
      If FirstExtentionDueDate <> tempDate AndAlso tempDate <> NullDate Then
        FirstExtentionDueDate = tempDate
      End If
    End Set
  End Property

  Public Property SecondExtString() As String
    Get
      If SecondExtentionDueDate Is Nothing Then
        Return ""
      ElseIf SecondExtentionDueDate <= CDate("1900-1-1") Then
        Return ""
      ElseIf SecondExtentionDueDate = CDate("1970-1-1") Then
        Return ""
      Else
        Return SecondExtentionDueDate.Value.ToShortDateString()
      End If
    End Get
    Set(ByVal value As String)
      Dim tempDate As Date = TextToDate(value)
      If SecondExtentionDueDate <> tempDate AndAlso tempDate <> NullDate Then
        SecondExtentionDueDate = tempDate
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns the active due date converted to text. When that date is missing, GetValueOrDefault
  ''' gives the default DateTime, so the text is that minimum date instead of an empty string.
  ''' </summary>
  Public ReadOnly Property ProjectDueString() As String
    Get
      If Project2ndExtention Then
        Return SecondExtentionDueDate.GetValueOrDefault().Date
      ElseIf Project1stExtention Then
        Return FirstExtentionDueDate.GetValueOrDefault().Date
      Else
        Return DueDate.GetValueOrDefault().Date
      End If
    End Get
  End Property

  ''' <summary>
  ''' Date-only form of ProjectDueDate. A missing date reads as the default DateTime.
  ''' CreateAlertEvent uses it as the event date.
  ''' </summary>
  Public Property ProjectDueDateValue() As DateTime
    Get
      Return ProjectDueDate.GetValueOrDefault().Date
    End Get
    Set(ByVal value As DateTime)
      If Not IsStupidDate(CType(value, DateTime?)) Then
        ProjectDueDate = value
      End If
    End Set
  End Property

  Public Property ProjectDueDate() As DateTime?
    Get
      If Project2ndExtention Then
        Return SecondExtentionDueDate
      ElseIf Project1stExtention Then
        Return FirstExtentionDueDate
      Else
        Return DueDate
      End If
    End Get
    Set(ByVal value As DateTime?)
      ' Writes to whichever slot is active, so with the first extension on, setting a date changes
      ' FirstExtentionDueDate and leaves DueDate alone.
      If Not IsStupidDate(value) Then
        If Project2ndExtention Then
          SecondExtentionDueDate = value
        ElseIf Project1stExtention Then
          FirstExtentionDueDate = value
        Else
          DueDate = value
        End If
      End If
    End Set
  End Property

  Public Property DueDateText() As String
    Get
      Dim strRetVal As String = ""
      If Project2ndExtention() Then
        strRetVal = "2nd Ext"
      ElseIf Project1stExtention() Then
        strRetVal = "1st Ext"
      Else
        strRetVal = "Due Date"
      End If
      Return strRetVal
    End Get
    Set(ByVal strText As String)
      ' "2nd Ext" turns on both flags, because the second extension follows the first. "1st Ext"
      ' turns on only the first. Any other text, including an empty string, clears both flags.
      If strText.Trim = "2nd Ext" Then
        Project2ndExtention = True
        Project1stExtention = True
      ElseIf strText.Trim = "1st Ext" Then
        Project2ndExtention = False
        Project1stExtention = True
      Else
        Project1stExtention = False
        Project2ndExtention = False
      End If
    End Set
  End Property

  ''' <summary>
  ''' This setter writes the column without setting HasChanged or ChangeSeverity.
  ''' </summary>
  Public Property UseProjectFeeInBudget() As Boolean
    Get
      Return nz(_ProjectTable.UseProjectFeeInBudget, False)
    End Get
    Set(value As Boolean)
      If UseProjectFeeInBudget <> value Then
        _ProjectTable.UseProjectFeeInBudget = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Budgeted hours. HoursDifferential, HoursPercentage and the time alert use this value, and a
  ''' budget of 0 turns those checks off.
  ''' </summary>
  Public Property BudgetHours() As Double
    Get
      Return nz(ProjectTable.fldProjectBudgetHours, 0)
    End Get
    Set(ByVal value As Double)
      If BudgetHours <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectBudgetHours = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Budgeted cost. CostDifferential, CostPercentage and the cost alert use this value.
  ''' </summary>
  Public Property BudgetDollars() As Double
    Get
      Return nz(ProjectTable.fldProjectBudgetDollars, 0)
    End Get
    Set(ByVal value As Double)
      If BudgetDollars <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectBudgetDollars = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Budgeted fee (retail). FeeDifferential, FeePercentage and the fee alert use this value.
  ''' </summary>
  Public Property BudgetRetail() As Double
    Get
      Return nz(ProjectTable.fldEstimateRetailDollars, 0)
    End Get
    Set(ByVal value As Double)
      If BudgetRetail <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldEstimateRetailDollars = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Both the getter and the setter round to four decimals, so 1.23456 is stored as 1.2346 and
  ''' small floating-point differences do not count as a change.
  ''' </summary>
  Public Property ActualHours() As Double
    Get
      Return Math.Round(nz(ProjectTable.fldProjectActualHours, 0.0), 4)
    End Get
    Set(ByVal value As Double)
      Dim hrs As Double = Math.Round(value, 4)
      If Me.ActualHours <> hrs Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectActualHours = hrs
        HasChanged = True
        ReminderNeedsUpdated = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Actual cost, filled by CalculateBudgetActuals from time card totals.
  ''' </summary>
  Public Property ActualCost() As Double
    Get
      Return nz(ProjectTable.fldProjectActualDollars, 0)
    End Get
    Set(ByVal value As Double)
      If Me.ActualCost <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectActualDollars = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActualRetail() As Double
    Get
      Return nz(ProjectTable.fldActualRetailDollars, 0)
    End Get
    Set(ByVal value As Double)
      If ActualRetail <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldActualRetailDollars = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property StaffEstimateHours() As Double
    Get
      Return nz(ProjectTable.fldStaffEstimateHours, 0)
    End Get
    Set(ByVal value As Double)
      If StaffEstimateHours <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldStaffEstimateHours = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' When the stored value's HasValue extension reports False, the getter resets the column to null
  ''' without setting HasChanged, so reading can change the row.
  ''' </summary>
  Public Property PromisedDate() As DateTime?
    Get
      If ProjectTable.fldPromisedDate.HasValue Then
        If Not ProjectTable.fldPromisedDate.Value.HasValue Then
          ProjectTable.fldPromisedDate = Nothing
        End If
      End If
      Return ProjectTable.fldPromisedDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value.HasValue Then
          ' Values that report no value through the same extension are stored as null.
          If Not value.Value.HasValue Then value = Nothing
        End If
        If (PromisedDate.HasValue Xor value.HasValue) OrElse (PromisedDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldPromisedDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public ReadOnly Property PromisedDateString() As String
    Get
      ' Empty for a null promised date or the NullDate marker, and the short date otherwise.
      If PromisedDate Is Nothing Then
        Return ""
      ElseIf PromisedDate.Value.Date = NullDate Then
        Return ""
      Else
        Return PromisedDate.Value.ToShortDateString
      End If
    End Get
  End Property

  ''' <summary>
  ''' The eight *AlertDismissed flags record dismissed red or yellow alerts per category (hours,
  ''' cost, delivery and retail). Each setter marks only HasChanged.
  ''' </summary>
  Public Property RedHoursAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldHoursAlertRedDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If RedHoursAlertDismissed <> value Then
        ProjectTable.fldHoursAlertRedDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property RedCostAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldCostAlertRedDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If RedCostAlertDismissed <> value Then
        ProjectTable.fldCostAlertRedDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property RedDeliveryAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldDeliveryAlertRedDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If RedDeliveryAlertDismissed <> value Then
        ProjectTable.fldDeliveryAlertRedDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property RedRetailAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldPriceAlertRedDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If RedRetailAlertDismissed <> value Then
        ProjectTable.fldPriceAlertRedDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property YellowHoursAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldHoursAlertYellowDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If YellowHoursAlertDismissed <> value Then
        ProjectTable.fldHoursAlertYellowDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property YellowCostAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldCostAlertYellowDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If YellowCostAlertDismissed <> value Then
        ProjectTable.fldCostAlertYellowDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property YellowRetailAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldPriceAlertYellowDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If YellowRetailAlertDismissed <> value Then
        ProjectTable.fldPriceAlertYellowDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property YellowDeliveryAlertDismissed() As Boolean
    Get
      Return nz(ProjectTable.fldDeliveryAlertYellowDismissed, False)
    End Get
    Set(ByVal value As Boolean)
      If YellowDeliveryAlertDismissed <> value Then
        ProjectTable.fldDeliveryAlertYellowDismissed = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' When set, red alert events are placed on the activity list. CreateAlertEvent copies this value
  ''' into the event's ActivityListOn.
  ''' </summary>
  Public Property ActivityListRed() As Boolean
    Get
      Return nz(ProjectTable.fldProjectActivityListRed, False)
    End Get
    Set(ByVal val As Boolean)
      If ActivityListRed <> val Then
        ProjectTable.fldProjectActivityListRed = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The ActivityList thresholds are copied from company defaults by CreateProject. The alert
  ''' evaluation in this class reads the PopupReminder thresholds and the delivery day limits
  ''' instead.
  ''' </summary>
  Public Property ActivityListRedHour() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListRedHour, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListRedHour <> val Then
        ProjectTable.fldProjectActivityListRedHour = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListRedCost() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListRedCost, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListRedCost <> val Then
        ProjectTable.fldProjectActivityListRedCost = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListRedPrice() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListRedPrice, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListRedPrice <> val Then
        ProjectTable.fldProjectActivityListRedPrice = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellow() As Boolean
    Get
      Return nz(ProjectTable.fldProjectActivityListYellow, False)
    End Get
    Set(ByVal val As Boolean)
      If ActivityListYellow <> val Then
        ProjectTable.fldProjectActivityListYellow = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellowHour() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListYellowHour, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListYellowHour <> val Then
        ProjectTable.fldProjectActivityListYellowHour = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellowCost() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListYellowCost, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListYellowCost <> val Then
        ProjectTable.fldProjectActivityListYellowCost = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellowPrice() As Double
    Get
      Return nz(ProjectTable.fldProjectActivityListYellowPrice, 0)
    End Get
    Set(ByVal val As Double)
      If ActivityListYellowPrice <> val Then
        ProjectTable.fldProjectActivityListYellowPrice = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' When set, red alert events show a popup. CreateAlertEvent copies this value into the event's
  ''' PopupOn.
  ''' </summary>
  Public Property PopupReminderRed() As Boolean
    Get
      Return nz(ProjectTable.fldProjectPopupReminderRed, False)
    End Get
    Set(ByVal val As Boolean)
      If PopupReminderRed <> val Then
        ProjectTable.fldProjectPopupReminderRed = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Red hours threshold, in percent of budget, used by EvaluateTime. A value of 0 matches every
  ''' project, since a percentage of 0 is still at least 0.
  ''' </summary>
  Public Property PopupReminderRedHour() As Double
    Get
      Return nz(ProjectTable.fldProjectPopUpReminderRedHour, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderRedHour <> val Then
        ProjectTable.fldProjectPopUpReminderRedHour = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Red cost threshold, in percent, used by EvaluateCost. It has the same zero caveat as the hours
  ''' threshold.
  ''' </summary>
  Public Property PopupReminderRedCost() As Double
    Get
      Return nz(ProjectTable.fldProjectPopUpReminderRedCost, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderRedCost <> val Then
        ProjectTable.fldProjectPopUpReminderRedCost = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Red fee threshold, in percent, used by EvaluateFee.
  ''' </summary>
  Public Property PopupReminderRedPrice() As Double
    Get
      Return nz(ProjectTable.fldProjectPopUpReminderRedPrice, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderRedPrice <> val Then
        ProjectTable.fldProjectPopUpReminderRedPrice = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' When set, yellow alert events show a popup.
  ''' </summary>
  Public Property PopupReminderYellow() As Boolean
    Get
      Return nz(ProjectTable.fldProjectPopupReminderYellow, False)
    End Get
    Set(ByVal val As Boolean)
      If PopupReminderYellow <> val Then
        ProjectTable.fldProjectPopupReminderYellow = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Yellow hours threshold, in percent. It is checked only when the red threshold is not reached.
  ''' </summary>
  Public Property PopupReminderYellowHour() As Double
    Get
      Return nz(ProjectTable.fldProjectPopupReminderYellowHour, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderYellowHour <> val Then
        ProjectTable.fldProjectPopupReminderYellowHour = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property PopupReminderYellowCost() As Double
    Get
      Return nz(ProjectTable.fldProjectPopupReminderYellowCost, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderYellowCost <> val Then
        ProjectTable.fldProjectPopupReminderYellowCost = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property PopupReminderYellowPrice() As Double
    Get
      Return nz(ProjectTable.fldProjectPopupReminderYellowPrice, 0)
    End Get
    Set(ByVal val As Double)
      If PopupReminderYellowPrice <> val Then
        ProjectTable.fldProjectPopupReminderYellowPrice = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Employee who receives red cost alerts. CreateProject sets this and the other *Staff properties
  ''' to the current employee.
  ''' </summary>
  Public Property ActivityListRedCostStaff() As Integer
    Get
      Return nz(ProjectTable.fldProjectActivityListRedCostStaff, 0)
    End Get
    Set(ByVal val As Integer)
      If ActivityListRedCostStaff <> val Then
        ProjectTable.fldProjectActivityListRedCostStaff = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListRedPriceStaff() As Integer
    Get
      Return nz(ProjectTable.fldProjectActivityListRedPriceStaff, 0)
    End Get
    Set(ByVal val As Integer)
      If ActivityListRedPriceStaff <> val Then
        ProjectTable.fldProjectActivityListRedPriceStaff = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellowCostStaff() As Integer
    Get
      Return nz(ProjectTable.fldProjectActivityListYellowCostStaff, 0)
    End Get
    Set(ByVal val As Integer)
      If ActivityListYellowCostStaff <> val Then
        ProjectTable.fldProjectActivityListYellowCostStaff = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ActivityListYellowPriceStaff() As Integer
    Get
      Return nz(ProjectTable.fldProjectActivityListYellowPriceStaff, 0)
    End Get
    Set(ByVal val As Integer)
      If ActivityListYellowPriceStaff <> val Then
        ProjectTable.fldProjectActivityListYellowPriceStaff = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ReminderDeliveryYellowAlert() As Integer
    Get
      Return nz(ProjectTable.fldReminderDeliveryYellowAlert, 0)
    End Get
    Set(ByVal value As Integer)
      If ReminderDeliveryYellowAlert <> value Then
        ProjectTable.fldReminderDeliveryYellowAlert = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property ReminderDeliveryRedAlert() As Integer
    Get
      Return nz(ProjectTable.fldReminderDeliveryRedAlert, 0)
    End Get
    Set(ByVal value As Integer)
      If ReminderDeliveryRedAlert <> value Then
        ProjectTable.fldReminderDeliveryRedAlert = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Yellow delivery limit in days. A project is yellow when the days left until the promised date
  ''' are at or below this value and above the red limit.
  ''' </summary>
  Public Property ActivityListDeliveryYellowAlert() As Integer
    Get
      Return nz(ProjectTable.fldActivityListDeliveryYellowAlert, 0)
    End Get
    Set(ByVal value As Integer)
      If ActivityListDeliveryYellowAlert <> value Then
        ProjectTable.fldActivityListDeliveryYellowAlert = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Red delivery limit in days, used by EvaluateDelivery. A negative number of days left, meaning
  ''' the promised date has passed, is at or below any limit of 0 or more.
  ''' </summary>
  Public Property ActivityListDeliveryRedAlert() As Integer
    Get
      Return nz(ProjectTable.fldActivityListDeliveryRedAlert, 0)
    End Get
    Set(ByVal value As Integer)
      If ActivityListDeliveryRedAlert <> value Then
        ProjectTable.fldActivityListDeliveryRedAlert = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' Rounds to a whole number, where the other differentials keep two decimals. For example, an
  ''' actual cost of 1234.6 against a budget of 1000 gives 235. A budget of 0 gives 0.
  ''' </summary>
  Public ReadOnly Property CostDifferential() As Double
    Get
      If BudgetDollars = 0 Then Return 0
      Return Math.Round(ActualCost - BudgetDollars)
    End Get
  End Property

  ''' <summary>
  ''' The ratio of actual cost to budget, rounded to two decimals. An actual cost of 750 against a
  ''' budget of 1000 gives 0.75, which the cost alert compares as 75 percent.
  ''' </summary>
  Public ReadOnly Property CostPercentage() As Double
    Get
      If BudgetDollars = 0 Then Return 0
      Return Math.Round(ActualCost / BudgetDollars, 2)
    End Get
  End Property

  Public ReadOnly Property HoursDifferential() As Double
    Get
      If BudgetHours = 0 Then Return 0
      Return Math.Round(ActualHours - BudgetHours, 2)
    End Get
  End Property

  ''' <summary>
  ''' An actual of 30 hours against a budget of 40 gives 0.75. A budget of 0 gives 0, so no time
  ''' alert can reach a positive threshold.
  ''' </summary>
  Public ReadOnly Property HoursPercentage() As Double
    Get
      If BudgetHours = 0 Then Return 0
      Return Math.Round(ActualHours / BudgetHours, 2)
    End Get
  End Property

  ''' <summary>
  ''' The number of days between the promised date and the customer date, or today when there is no
  ''' customer date. A positive span means the promised date is still later.
  ''' </summary>
  Public ReadOnly Property DeliveryDifferential() As TimeSpan
    Get
      If PromisedDate Is Nothing Then Return New TimeSpan(0)
      If PromisedDate = NullDate Then Return New TimeSpan(0)

      If CustDate IsNot Nothing Then
        Return PromisedDate.Value.Subtract(CustDate.Value.Date)
      Else
        Return PromisedDate.Value.Subtract(Date.Now.Date)
      End If
    End Get
  End Property

  ''' <summary>
  ''' The span from the received date to the promised date. Zero when either date is missing.
  ''' </summary>
  Public ReadOnly Property DeliveryReceivedDifferential() As TimeSpan
    Get
      If ReceivedDate Is Nothing Then Return New TimeSpan(0)
      If PromisedDate Is Nothing Then Return New TimeSpan(0)
      Return (PromisedDate.Value.Subtract(ReceivedDate.Value))
    End Get
  End Property

  ''' <summary>
  ''' Without a customer date, days are counted from today: +3 gives "3 days left", -1 gives "1 day
  ''' past", 0 gives "Due Today". With a customer date, a positive difference means early and a
  ''' negative one late, and equal dates give "0 days late".
  ''' </summary>
  Public ReadOnly Property DeliveryDaysLeft() As String
    Get
      Dim retval As String = ""
      If PromisedDate IsNot Nothing Then

        Dim d As Date = PromisedDate.Value
        If CustDate Is Nothing Then
          Dim Diff As Long = DateDiff(DateInterval.Day, Date.Now.Date, d)
          If Diff > 0 Then
            If Diff = 1 Then
              retval = "1 day left"
            Else
              retval = Diff & " days left"
            End If
          ElseIf Diff < 0 Then
            If Diff = -1 Then
              retval = "1 day past"
            Else
              retval = (Diff * -1) & " days past"
            End If
          Else
            retval = "Due Today"
          End If
        Else
          Dim Diff As Long = DateDiff(DateInterval.Day, CustDate.Value, d)
          If Diff > 0 Then
            If Diff = 1 Then
              retval = "1 day early"
            Else
              retval = Diff & " days early"
            End If
          ElseIf Diff < 0 Then
            If Diff = -1 Then
              retval = "1 day late"
            Else
              retval = (Diff * -1) & " days late"
            End If
          Else
            retval = "0 days late"
          End If
        End If
      End If

      Return retval
    End Get
  End Property

  ''' <summary>
  ''' Fee difference rounded to two decimals. A budget of 0 gives 0.
  ''' </summary>
  Public ReadOnly Property FeeDifferential() As Double
    Get
      If BudgetRetail = 0 Then Return 0
      Return Math.Round(ActualRetail - BudgetRetail, 2)
    End Get
  End Property

  Public ReadOnly Property FeePercentage() As Double
    Get
      If BudgetRetail = 0 Then Return 0
      Return Math.Round(ActualRetail / BudgetRetail, 2)
    End Get
  End Property

  ''' <summary>
  ''' A null value compares as unknown here, so only setting a value that differs from a stored
  ''' value counts as a change.
  ''' </summary>
  Public Property LastYearDeliveryDifference() As Integer?
    Get
      Return ProjectTable.fldLastYearDeliveryDifference
    End Get
    Set(ByVal value As Integer?)
      If LastYearDeliveryDifference <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldLastYearDeliveryDifference = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property LastYearHour() As Double
    Get
      Return nz(ProjectTable.fldLastYearHours, 0)
    End Get
    Set(ByVal val As Double)
      If LastYearHour <> val Then
        ChangeSeverity = SeverityLevel.Major
        _ProjectTable.fldLastYearHours = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property LastYearCost() As Double
    Get
      Return nz(ProjectTable.fldLastYearCost, 0)
    End Get
    Set(ByVal val As Double)
      If LastYearCost <> val Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldLastYearCost = val
        HasChanged = True
      End If
    End Set
  End Property

  Public Property LastYearFee() As Double
    Get
      Return nz(ProjectTable.fldLastYearFee, 0)
    End Get
    Set(ByVal val As Double)
      If LastYearFee <> val Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldLastYearFee = val
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter turns null into 0, so a project with no previous-year link reads as 0.
  ''' </summary>
  Public Property LastYearProjectID() As Integer?
    Get
      Return nz(ProjectTable.fldLastYearProjectID, 0)
    End Get
    Set(value As Integer?)
      If LastYearProjectID <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldLastYearProjectID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The getter turns the 1970-01-01 marker into null and sets HasChanged. The setter maps
  ''' 1900-01-01 and 1970-01-01 to null before comparing.
  ''' </summary>
  Public Property GovtDate() As DateTime?
    Get
      If ProjectTable.fldProjectGovtDate = CDate("1970/01/01") Then
        ProjectTable.fldProjectGovtDate = Nothing
        HasChanged = True
      End If
      Return ProjectTable.fldProjectGovtDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value = CDate("1900-1-1") Then value = Nothing
        If value = CDate("1970/01/01") Then value = Nothing
        If (GovtDate.HasValue Xor value.HasValue) OrElse (GovtDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProjectGovtDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Unlike GovtDate, the extension dates do no marker normalisation.
  ''' </summary>
  Public Property GovtFirstExtensionDate() As DateTime?
    Get
      Return ProjectTable.fldProject1stExtentionGovtDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If (GovtFirstExtensionDate.HasValue Xor value.HasValue) OrElse (value <> GovtFirstExtensionDate) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject1stExtentionGovtDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public Property GovtSecondExtensionDate() As DateTime?
    Get
      Return ProjectTable.fldProject2ndExtentionGovtDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If (GovtSecondExtensionDate.HasValue Xor value.HasValue) OrElse (value <> GovtSecondExtensionDate) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject2ndExtentionGovtDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The three government shipping setters write without setting HasChanged, unlike the customer
  ''' shipping setters.
  ''' </summary>
  Public Property GovtShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProjectGovtShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If GovtShippingID <> value Then
        ProjectTable.fldProjectGovtShippingID = value
      End If
    End Set
  End Property

  Public Property GovtFirstShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProject1stGovtShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If GovtFirstShippingID <> value Then
        ProjectTable.fldProject1stGovtShippingID = value
      End If
    End Set
  End Property

  Public Property GovtSecondShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProject2ndGovtShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If GovtSecondShippingID <> value Then
        ProjectTable.fldProject2ndGovtShippingID = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' The date used as the actual delivery date by DeliveryDifferential, DeliveryDaysLeft and
  ''' EvaluateDelivery. Marker handling matches GovtDate.
  ''' </summary>
  Public Property CustDate() As DateTime?
    Get
      If ProjectTable.fldProjectCustDate = CDate("1970/01/01") Then
        ProjectTable.fldProjectCustDate = Nothing
        HasChanged = True
      End If
      Return ProjectTable.fldProjectCustDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If value = CDate("1900-1-1") Then value = Nothing
        If value = CDate("1970/01/01") Then value = Nothing
        If (CustDate.HasValue Xor value.HasValue) OrElse (CustDate <> value) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProjectCustDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public ReadOnly Property CustDateString() As String
    Get
      ' Empty for a null date or the NullDate marker, and the short date otherwise.
      If CustDate Is Nothing OrElse CustDate.Value.Date = NullDate Then
        Return ""
      Else
        Return CustDate.Value.ToShortDateString
      End If
    End Get
  End Property

  Public Property CustFirstExtensionDate() As DateTime?
    Get
      Return ProjectTable.fldProject1stExtentionCustDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If (CustFirstExtensionDate.HasValue Xor value.HasValue) OrElse (value <> CustFirstExtensionDate) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject1stExtentionCustDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  Public Property CustSecondExtensionDate() As DateTime?
    Get
      Return ProjectTable.fldProject2ndExtentionCustDate
    End Get
    Set(ByVal value As DateTime?)
      If Not IsStupidDate(value) Then
        If (CustSecondExtensionDate.HasValue Xor value.HasValue) OrElse (value <> CustSecondExtensionDate) Then
          ChangeSeverity = SeverityLevel.Major
          ProjectTable.fldProject2ndExtentionCustDate = value
          HasChanged = True
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Customer shipping ids. Each change marks the project changed.
  ''' </summary>
  Public Property CustShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProjectCustShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If CustShippingID <> value Then
        ProjectTable.fldProjectCustShippingID = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property CustFirstShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProject1stCustShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If CustFirstShippingID <> value Then
        ProjectTable.fldProject1stCustShippingID = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property CustSecondShippingID() As Integer
    Get
      Return nz(ProjectTable.fldProject2ndCustShippingID, 0)
    End Get
    Set(ByVal value As Integer)
      If CustSecondShippingID <> value Then
        ProjectTable.fldProject2ndCustShippingID = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' The three staff slots store employee ids, and each change marks the project changed.
  ''' </summary>
  Public Property StaffFirst() As Integer
    Get
      Return nz(ProjectTable.fldStaff1st, 0)
    End Get
    Set(ByVal value As Integer)
      If StaffFirst <> value Then
        ProjectTable.fldStaff1st = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property StaffSecond() As Integer
    Get
      Return nz(ProjectTable.fldStaff2nd, 0)
    End Get
    Set(ByVal value As Integer)
      If StaffSecond <> value Then
        ProjectTable.fldStaff2nd = value
        HasChanged = True
      End If
    End Set
  End Property

  Public Property StaffThird() As Integer
    Get
      Return nz(ProjectTable.fldStaff3rd, 0)
    End Get
    Set(ByVal value As Integer)
      If StaffThird <> value Then
        ProjectTable.fldStaff3rd = value
        HasChanged = True
      End If
    End Set
  End Property

  ''' <summary>
  ''' A change to the delivery note counts as a Major change.
  ''' </summary>
  Public Property DeliveryNote() As String
    Get
      Return nz(ProjectTable.fldProjectDeliveryNote, "")
    End Get
    Set(ByVal value As String)
      If DeliveryNote <> value Then
        ChangeSeverity = SeverityLevel.Major
        ProjectTable.fldProjectDeliveryNote = value
        HasChanged = True
      End If
    End Set
  End Property

  Public ReadOnly Property CurrentStatusStatusID() As Integer
    Get
      ' Runs the current-status query on every read and returns 0 when there is no open,
      ' assignable status.
      Return GetCurrentStatusStatusID()
    End Get
  End Property

  ''' <summary>
  ''' The type is not declared, so the value is returned as Object.
  ''' </summary>
  Public ReadOnly Property CurrentStatusIndex
    Get
      Return GetCurrentStatusIndex()
    End Get
  End Property

  ''' <summary>
  ''' Returns the position of the current status for portal display. If its assignment description
  ''' can be viewed on the portal, that is CurrentStatusIndex. Otherwise the code falls back to the
  ''' project's portal-visible, assignable assignments. No current status, no description, or an
  ''' empty filtered list each give 0.
  ''' </summary>
  Public ReadOnly Property CurrentPortalStatus() As Integer
    Get
      Dim projectStatusID As Integer = 0
      Dim returnVal As Integer

      If (Me.GetCurrentStatusStatusID() > 0) Then

        ' The current status row is looked up again, once by GetCurrentStatusStatusID and again
        ' here, to get its description id.
        projectStatusID = nz(DLookup("fldStatusDescriptionID", "tblProjectStatus", "fldStatusID = " & Me.CurrentStatusStatusID()), 0)
        Dim adm As New AssignmentDescManager(projectStatusID)
        If adm.Count = 0 Then
          Return 0
        End If
        Dim AllowViewOnPortal As Boolean = adm(0).AllowViewOnPortal
        If (AllowViewOnPortal) Then
          returnVal = CurrentStatusIndex
        Else
          Dim AllAssignments As New ProjectAssignmentManager(Me.ProjectID, True)
          AllAssignments.RemoveAll(Function(a) Not a.AllowViewOnPortal)
          AllAssignments.RemoveAll(Function(a) Not a.CanAssign)
          If AllAssignments.Count = 0 Then Return 0
          For i = AllAssignments.Count - 1 To 0
            If (AllAssignments(i).AllowViewOnPortal = True) Then
              returnVal = i + 1
              Return returnVal
            Else
              Return 0
            End If
          Next
          Return 0
        End If
      Else
        Return 0
      End If
      Return returnVal

    End Get
  End Property

  ''' <summary>
  ''' The text counterpart of CurrentPortalStatus. It returns the index as text when the current
  ''' description can be viewed on the portal, and otherwise the description from the filtered
  ''' assignment list.
  ''' </summary>
  Public ReadOnly Property CurrentPortalStatusDesc() As String
    Get

      Dim projectStatusID As Integer = 0
      Dim returnVal As String
      Dim descript As String = ""

      If Me.GetCurrentStatusStatusID() > 0 Then
        projectStatusID = nz(DLookup("fldStatusDescriptionID", "tblProjectStatus", "fldStatusID = " & Me.CurrentStatusStatusID()), 0)
        Dim adm As New AssignmentDescManager(projectStatusID)
        If adm.Count = 0 Then Return ""
        Dim AllowViewOnPortal As Boolean = adm(0).AllowViewOnPortal
        If (AllowViewOnPortal) Then
          Return CStr(Me.CurrentStatusIndex())
        Else
          Dim AllAssignments As New ProjectAssignmentManager(Me.ProjectID, True)
          AllAssignments.RemoveAll(Function(a) Not a.AllowViewOnPortal)
          AllAssignments.RemoveAll(Function(a) Not a.CanAssign)
          If AllAssignments.Count = 0 Then Return ""
          For i = AllAssignments.Count - 1 To 0 Step 1
            If (AllAssignments(i).AllowViewOnPortal = True) Then
              descript = AllAssignments(i).Description
            Else
              Return ""
            End If
          Next
        End If
      Else
        descript = ""
      End If
      returnVal = descript
      Return returnVal
    End Get
  End Property

  ''' <summary>
  ''' Loads PortalStatuses on its first use.
  ''' </summary>
  Public ReadOnly Property HasPortalStatuses() As Boolean
    Get
      Return PortalStatuses.Count > 0
    End Get
  End Property

  Private _pam As ProjectAssignmentManager
  ''' <summary>
  ''' Loaded and filtered once, keeping only assignments that can be viewed on the portal and
  ''' assigned. Later status changes are not reflected until a new Project instance is used.
  ''' </summary>
  Public ReadOnly Property PortalStatuses() As ProjectAssignmentManager
    Get
      If _pam Is Nothing Then
        _pam = New ProjectAssignmentManager(Me.ProjectID, True)
        _pam.RemoveAll(Function(a) Not a.AllowViewOnPortal)
        _pam.RemoveAll(Function(a) Not a.CanAssign)
      End If

      Return _pam
    End Get
  End Property

  ''' <summary>
  ''' Returns True only when the value equals the date parsed from that literal. Nothing compares as
  ''' unknown, so it is not treated as a rejected date. Many date setters use this check to ignore
  ''' such values.
  ''' </summary>
  Public Function IsStupidDate(ByVal value As DateTime?)
    If value = CDate("#12:00:00 AM#") Then
      Return True
    End If
    Return False
  End Function
#End Region

  ''' <summary>
  ''' A new project starts with an empty row and is marked changed from the start, so saving it
  ''' writes the row.
  ''' </summary>
  Public Sub New()
    ProjectTable = New tblProject
    HasChanged = True
  End Sub

  ''' <summary>
  ''' Wraps an existing row without marking it changed.
  ''' </summary>
  Public Sub New(ByVal ProjTable As tblProject)
    ProjectTable = ProjTable
  End Sub

  ''' <summary>
  ''' Counts other projects, excluding this ProjectID, with the same contact, description, due date
  ''' and alias. A null alias is treated as empty, and quotes in the alias are doubled for the SQL
  ''' text. 0 means no duplicate.
  ''' </summary>
  <System.Reflection.Obfuscation(Feature:="renaming", ApplyToMembers:=False, Exclude:=True, StripAfterObfuscation:=True)>
  Public Function FindDuplicates(ByVal ContactID As Integer, _
                                 ByVal ProjectDescID As Integer, ByVal DueDate As Date) As Integer
    Return nz(DCount("fldProjectID", "tblProject", _
    String.Format("fldProjectContactID = {0} AND fldProjectDescriptionID = {1} AND fldProjectDueDate = '{2}' AND fldProjectID <> {3} AND ISNULL(fldProjectAlias, '') = '{4}'", ContactID, ProjectDescID, ToSQLShortDateFormat(DueDate), ProjectID, ProjectAlias.Replace("'", "''"))), 0)
  End Function

  ''' <summary>
  ''' The same duplicate check, matched by year instead of due date. The alias comes from this
  ''' instance, not from a parameter.
  ''' </summary>
  <System.Reflection.Obfuscation(Feature:="Renaming", ApplyToMembers:=False, Exclude:=True, StripAfterObfuscation:=True)>
  Public Function FindDuplicates(ByVal ContactID As Integer, _
                                 ByVal ProjectDescID As Integer, ByVal ProjYear As Integer) As Integer

    Dim projAlias As String = nz(ProjectAlias, "")

    Return nz(DCount("fldProjectID", "tblProject", _
    String.Format("fldProjectContactID = {0} AND fldProjectDescriptionID = {1} AND fldProjectYear = {2} AND ISNULL(fldProjectAlias, '') = '{3}' AND fldProjectID <> {4}", ContactID, ProjectDescID, ProjYear, projAlias.Replace("'", "''"), ProjectID)), 0)
  End Function

  ''' <summary>
  ''' Sets up a new project. Assigning DescriptionID runs its setter, which also applies the
  ''' description's reminder defaults and may fill PromisedDate. The alert flags and thresholds are
  ''' then copied from the company settings.
  ''' </summary>
  Public Sub CreateProject()
    CurrentStatusID = 1
    ' Picks the first current description ordered by SortOrder, with a null SortOrder sorted last
    ' through the 999999 substitute, then by name. The ORDER BY is passed as part of the criteria
    ' text. With no current descriptions the result is 0.
    DescriptionID = nz(DLookup("fldProjectDescID", "valTblProjectDescriptions", "fldCurrent = 1 ORDER BY isnull(SortOrder, 999999), fldProjectDescription"), 0)

    ActivityListRed = MyCompany.ProjectActivityListRed
    ActivityListRedHour = MyCompany.ProjectActivityListRedHour
    ActivityListRedCost = MyCompany.ProjectActivityListRedCost
    ' All four alert staff slots start as the employee creating the project.
    ActivityListRedCostStaff = MyNamespace.EmployeeID
    ActivityListRedPrice = MyCompany.ProjectActivityListRedPrice
    ActivityListRedPriceStaff = MyNamespace.EmployeeID
    ActivityListYellow = MyCompany.ProjectActivityListYellow
    ActivityListYellowHour = MyCompany.ProjectActivityListYellowHour
    ActivityListYellowCost = MyCompany.ProjectActivityListYellowCost
    ActivityListYellowCostStaff = MyNamespace.EmployeeID
    ActivityListYellowPrice = MyCompany.ProjectActivityListYellowPrice
    ActivityListYellowPriceStaff = MyNamespace.EmployeeID
    PopupReminderRed = MyCompany.ProjectPopupReminderRed
    PopupReminderRedHour = MyCompany.ProjectPopUpReminderRedHour
    PopupReminderRedCost = MyCompany.ProjectPopUpReminderRedCost
    PopupReminderRedPrice = MyCompany.ProjectPopUpReminderRedPrice
    PopupReminderYellow = MyCompany.ProjectPopupReminderYellow
    PopupReminderYellowHour = MyCompany.ProjectPopupReminderYellowHour
    PopupReminderYellowCost = MyCompany.ProjectPopupReminderYellowCost
    PopupReminderYellowPrice = MyCompany.ProjectPopupReminderYellowPrice
    ReminderDeliveryRedAlert = MyCompany.ReminderDeliveryRedAlert
    ReminderDeliveryYellowAlert = MyCompany.ReminderDeliveryYellowAlert
    ActivityListDeliveryRedAlert = MyCompany.ActivityListDeliveryRedAlert
    ActivityListDeliveryYellowAlert = MyCompany.ActivityListDeliveryYellowAlert
  End Sub

  ''' <summary>
  ''' Copies the reminder, popup, unprocessed and priority settings from the project's description,
  ''' or from the company defaults when the description is not found. Each assignment goes through
  ''' its setter, so flags are raised only for values that really change.
  ''' </summary>
  Public Sub SetReminderValues()
    Using adm As New ProjectDescriptionManager(DescriptionID)
      If adm.Count > 0 Then
        Me.Popup = adm(0).ProjectPopupReminder
        Me.PopupValue = adm(0).ProjectPopupReminderValue
        Me.ReminderOn = adm(0).AddProjectToActivityList
        Me.ReminderValue = adm(0).ProjectActivityListValue
        Me.UnprocessedOn = adm(0).UnprocessedPopupOn
        Me.UnprocessedValue = adm(0).UnprocessedPopupValue
        Me.UnprocessedTaskListOn = adm(0).UnprocessedTaskListOn
        Me.UnprocessedTaskListValue = adm(0).UnprocessedTaskListValue
        Me.NotUnprocessedOn = adm(0).DefaultStatusPopupOn
        Me.NotUnprocessedPopupDays = adm(0).DefaultStatusPopupValue
        Me.NotUnprocessedTaskListOn = adm(0).AddToActivityList
        Me.NotUnprocessedActivityListDays = adm(0).ActivityListInterval
        Me.Priority = adm(0).DefaultProjectPriority
      Else
        Me.Popup = MyCompany.ProjectPopup
        Me.PopupValue = MyCompany.ProjectPopupValue
        Me.ReminderOn = MyCompany.DefaultProjectDueDateTaskListOn
        Me.ReminderValue = MyCompany.DefaultProjectDueDateTaskListValue
        Me.UnprocessedOn = MyCompany.ProjectStatusUnprocessedPopupOn
        Me.UnprocessedValue = MyCompany.ProjectStatusUnprocessedPopupValue
        Me.UnprocessedTaskListOn = MyCompany.DefaultProjecStatustUnprocessedTaskListOn
        Me.UnprocessedTaskListValue = MyCompany.DefaultProjecStatustUnprocessedTaskListValue
        Me.NotUnprocessedOn = MyCompany.ProjectStatusNotUnprocessedPopupOn
        Me.NotUnprocessedPopupDays = MyCompany.NotUnprocessedPopupDays
        Me.NotUnprocessedTaskListOn = MyCompany.DefaultProjecStatustNotUnprocessedTaskListOn
        Me.NotUnprocessedActivityListDays = MyCompany.NotUnprocessedActivityListDays
        Me.Priority = MyCompany.DefaultProjectPriority
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Copies the description's default work code and budgets onto the project. A null default budget
  ''' becomes 0, and a null work code is stored as 0 by the WorkCodeID setter.
  ''' </summary>
  Public Sub UpdateDefaultBudgetInfo()
    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Dim dsq = From d In db.valTblProjectDescriptions _
              Where d.fldProjectDescID = Me.DescriptionID _
              Select wc = d.fldDefaultWorkCodeID, b = d.fldDefaultBudgetDollars, f = d.fldDefaultBudgetFee, h = d.fldDefaultBudgetHours

    ' The query filters on the description key, so the loop applies one row. If no row is found,
    ' the values stay as they are.
    For Each d In dsq
      WorkCodeID = d.wc
      BudgetHours = nz(d.h, 0)
      BudgetDollars = nz(d.b, 0)
      BudgetRetail = nz(d.f, 0)
    Next
  End Sub

  ''' <summary>
  ''' Returns the first assignable assignment whose description matches CurrentStatusID, or Nothing
  ''' when none matches. The second loop looks up that assignment again by its StatusID in the same
  ''' filtered list.
  ''' </summary>
  Public Function GetCurrentStatus() As ProjectAssignment
    Dim pam As New ProjectAssignmentManager(Me.ProjectID)
    pam.RemoveAll(Function(a) Not a.CanAssign)
    Dim c = From x In pam Where x.DescriptionID = Me.CurrentStatusID
    If c.Count > 0 Then
      Dim StatusID = 0
      For Each a In c
        StatusID = a.StatusID
        Exit For
      Next
      For Each a In pam
        If a.StatusID = StatusID Then Return a
      Next
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' The description of a completed, assignable status. If there is none, the result is an empty
  ''' string.
  ''' </summary>
  Public Function GetLastStatusDesc() As String
    Dim Sql As String = String.Format("SELECT TOP 1 PS.fldProjectStatusDesc FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE fldStatusCompleted = 1 AND CanAssign = 1 AND fldProjectID = {0} ORDER BY fldStatusEndDate, fldStatusEndTime DESC", ProjectID)
    Return nz(ExecuteScalar(Sql), "")
  End Function

  ''' <summary>
  ''' Unlike GetLastStatusDesc, this query does not filter on CanAssign.
  ''' </summary>
  Public Function GetLastStatusInitials() As String
    Dim Sql As String = String.Format("SELECT TOP 1 E.fldInitials FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE fldStatusCompleted = 1 And fldProjectID = {0} ORDER BY fldStatusEndDate, fldStatusEndTime DESC", ProjectID)
    Return nz(ExecuteScalar(Sql), "")
  End Function

  Public Function GetLastStatusDate() As String
    Dim Sql As String = String.Format("SELECT TOP 1 S.fldStatusCompletedDate FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE fldStatusCompleted = 1 And fldProjectID = {0} ORDER BY fldStatusEndDate, fldStatusEndTime DESC", ProjectID)
    ' No row gives NullDate, which is returned as an empty string. Otherwise the result is the
    ' short date.
    Dim Info As DateTime = CDate(nz(ExecuteScalar(Sql), NullDate))
    If Info = NullDate Then
      Return ""
    Else
      Return Info.ToString("d")
    End If
  End Function

  ''' <summary>
  ''' The begin date of an unfinished status, in short date format, or an empty string when there is
  ''' none.
  ''' </summary>
  Public Function GetCurrentStatusDate() As String
    Dim Sql As String = String.Format("SELECT TOP 1 S.fldStatusBeginDate FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE fldStatusCompleted = 0 And fldProjectID = {0} ORDER BY fldStatusCompletedDate DESC", ProjectID)
    Dim Info As DateTime = CDate(nz(ExecuteScalar(Sql), NullDate))
    If Info = NullDate Then
      Return ""
    Else
      Return Info.ToString("d")
    End If
  End Function


  ''' <summary>
  ''' Rounds the recorded hours to two decimals and adds " hrs": 1.256 becomes "1.26 hrs". No row
  ''' gives an empty string.
  ''' </summary>
  Public Function GetLastStatusTime() As String
    Dim Sql As String = String.Format("SELECT TOP 1 S.fldStatusTimeActual FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE fldStatusCompleted = 1 And fldProjectID = {0} ORDER BY fldStatusEndDate, fldStatusEndTime DESC", ProjectID)
    Dim Info As String = nz(ExecuteScalar(Sql), "")
    If Info = "" Then
      Return Info
    Else
      Return Math.Round(CDbl(Info), 2) & " hrs"
    End If
  End Function

  ''' <summary>
  ''' Keeps one summary row per project in tblProjectDescriptions. If the row is missing, it is
  ''' inserted with SQL. If it exists, it is updated through LINQ.
  ''' </summary>
  Public Sub InsertProjectDescription()
    Using db As New PelriNorDataContext(GetSQLConnectionString(120))
      Dim dsq = From x In db.tblProjectDescriptions Where x.fldProjectID = ProjectID
      If dsq.Count = 0 Then
        Dim completedFlag As Integer = 0
        If Me.Completed = True Then
          completedFlag = 1
        End If
        ' IDENTITY_INSERT is switched on only for this statement so that the row can take the
        ' project's own id. Quotes in the text values are doubled.
        RunSQL(String.Format("SET IDENTITY_INSERT tblProjectDescriptions ON; INSERT INTO tblProjectDescriptions (fldProjectID, ProjectDesc, fldProjectAlias, fldProjectContactID, fldProjectYear, fldProjectCompleted, fldProjectDescription) VALUES ({0}, '{1}', '{2}', {3}, {4}, {5}, '{6}'); SET IDENTITY_INSERT tblProjectDescriptions OFF", ProjectID, ProjectDescription().Replace("'", "''"), ProjectAlias.Replace("'", "''"), ContactID, Year, completedFlag, DLookup("fldProjectDescription", "valtblProjectDescriptions", "fldProjectDescID = " & DescriptionID).Replace("'", "''")))
        Exit Sub
      End If
      ' Each matching row is updated and submitted on its own.
      For Each pd In dsq
        pd.ProjectDesc = ProjectDescription()
        pd.fldProjectAlias = ProjectAlias
        pd.fldProjectContactID = ContactID
        pd.fldProjectYear = Year
        pd.fldProjectCompleted = Completed
        pd.fldProjectDescription = nz(DLookup("fldProjectDescription", "valtblProjectDescriptions", "fldProjectDescID = " & DescriptionID), "")
        SubmitChanges(db)
      Next

    End Using
  End Sub

  ''' <summary>
  ''' For company type 2 the result is "Alias - Description", or DisplayAs when there is no alias.
  ''' Otherwise it is "Year - Description" when the year is above 0, followed by " - Alias". With
  ''' year 0 and an alias, the result therefore starts with " - ".
  ''' </summary>
  Public Function ProjectDescription() As String
    Dim ProjDesc As String = nz(DLookup("fldProjectDescription", "valTblProjectDescriptions", "fldProjectDescID = " & DescriptionID), "")
    Dim returnVal As String = ""
    If MyCompany.CompanyTypeID = 2.0! Then
      If ProjectAlias <> "" Then
        returnVal = String.Format("{0} - {1}", ProjectAlias, ProjDesc)
      Else
        returnVal = Description
      End If
    Else
      If Year > 0 Then
        returnVal = String.Format("{0} - {1}", Year, ProjDesc)
      End If
      If ProjectAlias <> "" Then
        returnVal = returnVal & String.Format(" - {0}", ProjectAlias)
      End If
    End If
    Return returnVal
  End Function

  ''' <summary>
  ''' Filled by the first HasTimecards call and then reused.
  ''' </summary>
  Private _hasTimeCards As Boolean = False
  Private _checkedTC As Boolean = False
  ''' <summary>
  ''' The first call decides the cached answer. Later calls return it whatever viewAll and
  ''' EmployeeID they pass.
  ''' </summary>
  Public Function HasTimecards(Optional viewAll As Boolean = True, Optional EmployeeID As Integer = 0) As Boolean
    If Not _checkedTC Then
      Dim sql As String = String.Format("fldTimeCardProjectID = {0}", ProjectID)
      If Not viewAll Then
        sql += String.Format(" AND fldTimeCardEmployeeID = {0}", EmployeeID)
      End If
      _hasTimeCards = DLookup("Count(fldTimeCardID)", "tblTimeCard", sql) > 0
      _checkedTC = True
    End If

    Return _hasTimeCards
  End Function

  ''' <summary>
  ''' True when any loaded status relation has a time estimate.
  ''' </summary>
  Public Function HasBudgetItems() As Boolean
    Dim returnVal As Boolean = False
    Try
      If ProjectTable.tblProjectStatusRelations.Count > 0 Then
        returnVal = ProjectTable.tblProjectStatusRelations.LongCount(Function(x) x.tblProjectStatus.fldStatusTimeEstimate IsNot Nothing) > 0
      Else
        returnVal = False
      End If
    Catch ex As Exception
      Using pam As New ProjectAssignmentManager(Me.ProjectID)
        pam.RemoveAll(Function(a) a.TimeEstimateValue Is Nothing)
        returnVal = pam.Count > 0
      End Using
      Return returnVal
    End Try
    Return returnVal
  End Function

  ''' <summary>
  ''' Returns the first unfinished, assignable status, ordered by begin date (a null begin date
  ''' sorts last through the 12/31/2399 substitute), then begin time, then id. Returns 0 when there
  ''' is none.
  ''' </summary>
  Public Function GetCurrentStatusStatusID() As Integer
    Return nz(ExecuteScalar(String.Format("SELECT TOP 1 S.fldStatusID FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE ISNULL(fldStatusCompleted,0) = 0 AND CanAssign = 1 And fldProjectID = {0} ORDER BY ISNULL(fldStatusBeginDate, '12/31/2399'), fldStatusBeginTime, S.fldStatusID", ProjectID)), 0)
  End Function

  ''' <summary>
  ''' Counts the assignable statuses whose id is at or below the current one. If the current status
  ''' has the third-lowest id, the result is 3. With no current status, the filter is an id at or
  ''' below 0, and the count is 0.
  ''' </summary>
  Public Function GetCurrentStatusIndex() As Integer
    Return nz(ExecuteScalar(String.Format("SELECT Count(S.fldStatusID) FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID WHERE fldStatusID <= {0} AND CanAssign = 1 And fldProjectID = {1}", Me.GetCurrentStatusStatusID(), ProjectID)), 0)
  End Function

  ''' <summary>
  ''' Keeps only time cards that are billable, have billable time with markups, and are not
  ''' invoiced. Any card left means there is unbilled work in progress.
  ''' </summary>
  Public Function UnbilledWIPExists() As Boolean
    Dim tcm As New TimeCardManager(Me.ProjectID, False)
    ' Or, not OrElse, evaluates all three conditions on each card, which only affects performance.
    tcm.RemoveAll(Function(tc) Not tc.Billable Or tc.BillableTimeWithMarkups = 0 Or tc.InvoiceID > 0)
    Dim returnval As Boolean = tcm.Count > 0
    tcm.Dispose()
    Return returnval
  End Function

  ''' <summary>
  ''' Recalculates actual hours, cost and fee from time cards. Each value goes through its setter,
  ''' so a real change is marked Major. A project without cards gets 0 for each.
  ''' </summary>
  Public Sub CalculateBudgetActuals()
    ActualHours = nz(DSum("fldTimeCardTotalTime", "tblTimeCard", "fldTimeCardProjectID = " & ProjectID), 0)
    ' The cost uses each card's staff rate, or the employee's burden rate when the card has none,
    ' multiplied by the card's hours.
    ActualCost = nz(DSum("isnull(fldTimeCardStaffRate, fldEmployeeBurden) * fldTimeCardTotalTime", "tblTimeCard" & _
                    " INNER JOIN tblEmployees ON fldTimeCardEmployeeID = fldEmployeeID", "fldTimeCardProjectID = " & ProjectID), 0)

    ' Each card's billable amount is cast to money and rounded to two decimals before summing. A
    ' card with a missing amount counts as 0.
    ActualRetail = nz(DLookup("sum( isnull( round( cast( fldTimeCardBillableTime as money ) * cast( fldTimeCardBillableRate as money ), 2 ), 0 ) )", "tblTimeCard", "fldTimeCardProjectID = " & ProjectID), 0)
  End Sub

  ''' <summary>
  ''' Lets other code in the assembly raise the completion event for a given project.
  ''' </summary>
  Friend Sub RaiseProjectCompletedChanged(p As Project)
    RaiseEvent ProjectCompletedChanged(p)
  End Sub

  Public Sub Save()
    ' Only raises SaveProject. With no handler attached, nothing is saved.
    RaiseEvent SaveProject(Me)
  End Sub

  Public Function ProjectHasFiles()
    ' True when any document references this project. The Year and ProjectAlias setters use it to
    ' set DocMgmtNeedsUpdate.
    Return nz(DLookup("COUNT(fldDocumentID)", "tblDocuments", "fldDocumentProjectID = " & ProjectID), 0) > 0
  End Function

  ''' <summary>
  ''' Read from the description table on every call. A missing value gives False.
  ''' </summary>
  Public Function AutoPopulatePromisedDate() As Boolean
    Return CBool(nz(DLookup("AutoPopulatePromisedDate", "valtblProjectDescriptions", "fldProjectDescID = " & DescriptionID), False))
  End Function

  ''' <summary>
  ''' The False fallback converts to 0, so a missing setting gives 0 days.
  ''' </summary>
  Public Function AutoPopulateDays() As Integer
    Return CInt(nz(DLookup("AutoPopulatePromisedDateDays", "valtblProjectDescriptions", "fldProjectDescID = " & DescriptionID), False))
  End Function

  ''' <summary>
  ''' A missing setting gives 0, which the DescriptionID and ReceivedDate setters treat as counting
  ''' forward from the received date.
  ''' </summary>
  Public Function AutoPopulatePeriod() As Integer
    Return CInt(nz(DLookup("AutoPopulatePromisedDatePeriod", "valtblProjectDescriptions", "fldProjectDescID = " & DescriptionID), False))
  End Function

  ''' <summary>
  ''' Copies the description's check list items into the project's own check list and saves them.
  ''' Then each unfinished assignment without a check list creates its own.
  ''' </summary>
  Public Sub CreateCheckLists()
    Dim clagm = New CheckListAssignmentGroupManager(-1, DescriptionID)
    Dim clm = New CheckListManager()

    For Each cl In clagm
      With clm.AddNew
        .Description = cl.CheckListItemDescription
        .AssignmentID = Me.ProjectID
        .TaskTypeID = LinqLayer.CheckList.TypeEnum.Project
      End With
    Next
    clm.Save()

    Dim pam = New ProjectAssignmentManager(Me.ProjectID)
    pam.RemoveAll(Function(a) a.Completed)
    pam.RemoveAll(Function(a) a.AssignmentCheckListManager.Count > 0)
    For Each p In pam
      p.CreateCheckLists()
    Next

  End Sub

  ''' <summary>
  ''' Runs CreateCheckLists on a thread-pool task. Exceptions are captured in the returned task, not
  ''' thrown to the caller.
  ''' </summary>
  Public Function CreateCheckListsAsync() As System.Threading.Tasks.Task
    Return System.Threading.Tasks.Task.Factory.Start(AddressOf CreateCheckLists)
  End Function

  ''' <summary>
  ''' Evaluates the alerts for the project with this id on a worker task. The activity list is
  ''' refreshed only when the task succeeds and the project was found.
  ''' </summary>
  Public Shared Sub EvaluateAlertsAsync(projectID As Integer)
    Dim t1 = Task(Of Boolean).Factory.StartNew(Function() EvaluateAlerts(projectID))
    t1.ContinueWith(Sub(tsk)
                      ' Exception is checked first, so Result is read only after a successful
                      ' task.
                      If (tsk.Exception Is Nothing) AndAlso (tsk.Result) Then
                        Utility.RefreshActivityList()
                      End If
                    End Sub)
  End Sub

  ''' <summary>
  ''' The True flag makes any call to this overload a compile error. The id-based overload replaces
  ''' it.
  ''' </summary>
  <Obsolete("Use the EvaluateAlertsAsync(ProjectID as integer) instead. This was causing threading issues", True)>
  Public Shared Sub EvaluateAlertsAsync(proj As Project)
    Dim t As New System.Threading.Thread(Sub() EvaluateAlerts(proj))
    t.Start()
  End Sub

  ''' <summary>
  ''' Loads a fresh copy of the project by id and evaluates it. Returns False when no project is
  ''' found.
  ''' </summary>
  Public Shared Function EvaluateAlerts(projectID As Integer) As Boolean
    Dim evald As Boolean = False
    Using pm As New ProjectManager(projectID, CByte(1))
      If pm.Count > 0 Then
        Project.EvaluateAlerts(pm.FirstOrDefault())
        evald = True
      End If
    End Using

    Return evald
  End Function

  ''' <summary>
  ''' Checks time, fee, cost and delivery. Yellow or Red creates or updates that category's event,
  ''' and Green deletes both of its events. The event type pairs are time 22/26, fee 20/24, cost
  ''' 19/23 and delivery 21/25.
  ''' </summary>
  Public Shared Sub EvaluateAlerts(proj As Project, Optional am As ActivityManager = Nothing)
    ' A disposed project has no row, and nothing is evaluated for it.
    If proj.ProjectTable IsNot Nothing Then
      Dim objTime As Project.AlertLevel = EvaluateTime(proj)
      Dim objFee As Project.AlertLevel = EvaluateFee(proj)
      Dim objCost As Project.AlertLevel = EvaluateCost(proj)
      Dim objDelivery As Project.AlertLevel = EvaluateDelivery(proj)

      If objTime = Project.AlertLevel.Yellow Then
        proj.CreateAlertEvent(22, am)
      ElseIf objTime = Project.AlertLevel.Red Then
        proj.CreateAlertEvent(26, am)
      End If

      If objFee = Project.AlertLevel.Yellow Then
        proj.CreateAlertEvent(20, am)
      ElseIf objFee = Project.AlertLevel.Red Then
        proj.CreateAlertEvent(24, am)
      End If

      If objCost = Project.AlertLevel.Yellow Then
        proj.CreateAlertEvent(19, am)
      ElseIf objCost = Project.AlertLevel.Red Then
        proj.CreateAlertEvent(23, am)
      End If

      If objDelivery = Project.AlertLevel.Yellow Then
        proj.CreateAlertEvent(21, am)
      ElseIf objDelivery = Project.AlertLevel.Red Then
        proj.CreateAlertEvent(25, am)
      End If

      ' Comparing with 0 means the Green level.
      If objTime = 0 Then proj.CleanTimeAlerts()
      If objFee = 0 Then proj.CleanFeeAlerts()
      If objCost = 0 Then proj.CleanCostAlerts()
      If objDelivery = 0 Then proj.CleanDeliveryAlerts()

    End If
  End Sub

  ''' <summary>
  ''' Converts the hours ratio to a percentage. A budget of 40 hours and 36 actual gives 0.9, so 90.
  ''' With a red threshold of 100 and yellow of 80 the result is Yellow. The red threshold is
  ''' checked first.
  ''' </summary>
  Private Shared Function EvaluateTime(ByRef proj As Project) As AlertLevel
    Dim status As Project.AlertLevel = Project.AlertLevel.Green
    Dim val As Double = proj.HoursPercentage() * 100
    If val >= proj.PopupReminderRedHour Then
      status = Project.AlertLevel.Red
    ElseIf val >= proj.PopupReminderYellowHour Then
      status = Project.AlertLevel.Yellow
    End If
    Return status
  End Function

  ''' <summary>
  ''' Converts the fee ratio to a percentage and compares it with the price thresholds, red first.
  ''' </summary>
  Private Shared Function EvaluateFee(ByRef proj As Project) As AlertLevel
    Dim status As Project.AlertLevel = Project.AlertLevel.Green
    Dim val As Double = proj.FeePercentage() * 100
    If val >= proj.PopupReminderRedPrice Then
      status = Project.AlertLevel.Red
    ElseIf val >= proj.PopupReminderYellowPrice Then
      status = Project.AlertLevel.Yellow
    End If
    Return status
  End Function

  ''' <summary>
  ''' Converts the cost ratio to a percentage and compares it with the cost thresholds, red first.
  ''' </summary>
  Private Shared Function EvaluateCost(ByRef proj As Project) As AlertLevel
    Dim status As Project.AlertLevel = Project.AlertLevel.Green
    Dim val As Double = proj.CostPercentage() * 100
    If val >= proj.PopupReminderRedCost Then
      status = Project.AlertLevel.Red
    ElseIf val >= proj.PopupReminderYellowCost Then
      status = Project.AlertLevel.Yellow
    End If
    Return status
  End Function

  ''' <summary>
  ''' Measures days from the customer date, or from today when there is none, to the promised date,
  ''' and compares them with the delivery limits. For example, 3 days left with red 2 and yellow 5
  ''' gives Yellow. A missing promised date stays Green.
  ''' </summary>
  Private Shared Function EvaluateDelivery(ByRef proj As Project) As AlertLevel
    Dim status As Project.AlertLevel = Project.AlertLevel.Green
    If proj.PromisedDate IsNot Nothing Then
      If proj.PromisedDate <> NullDate Then
        If proj.CustDate IsNot Nothing AndAlso proj.CustDate <> NullDate Then
          If CDate(proj.PromisedDate).Subtract(CDate(proj.CustDate).Date()).Days <= proj.ActivityListDeliveryRedAlert Then
            status = Project.AlertLevel.Red
          ElseIf CDate(proj.PromisedDate).Subtract(CDate(proj.CustDate).Date()).Days <= proj.ActivityListDeliveryYellowAlert Then
            status = Project.AlertLevel.Yellow
          End If
        Else
          If CDate(proj.PromisedDate).Subtract(Date.Now.Date()).Days <= proj.ActivityListDeliveryRedAlert Then
            status = Project.AlertLevel.Red
          ElseIf CDate(proj.PromisedDate).Subtract(Date.Now.Date()).Days <= proj.ActivityListDeliveryYellowAlert Then
            status = Project.AlertLevel.Yellow
          End If
        End If
      End If
    End If

    Return status
  End Function

  ''' <summary>
  ''' Removes both the yellow (22) and red (26) time events for this project, if they exist. The
  ''' other Clean* methods do the same for their pairs.
  ''' </summary>
  Public Sub CleanTimeAlerts()
    Dim eventID As Integer = GetEventID(Me.ProjectID, 22)

    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If

    eventID = GetEventID(Me.ProjectID, 26)
    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If
  End Sub

  Public Sub CleanFeeAlerts()
    Dim eventID As Integer = GetEventID(Me.ProjectID, 20)

    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If

    eventID = GetEventID(Me.ProjectID, 24)
    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If
  End Sub

  Public Sub CleanCostAlerts()
    Dim eventID As Integer = GetEventID(Me.ProjectID, 19)

    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If

    eventID = GetEventID(Me.ProjectID, 23)
    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If
  End Sub

  Public Sub CleanDeliveryAlerts()
    Dim eventID As Integer = GetEventID(Me.ProjectID, 21)

    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If

    eventID = GetEventID(Me.ProjectID, 25)
    If eventID > 0 Then
      RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
    End If
  End Sub

  ''' <summary>
  ''' Creates or updates one alert event for this project. Any existing event of the same type is
  ''' reused, the opposite-colour event of the category is deleted, and the event fields are then
  ''' rebuilt from the project's current values.
  ''' </summary>
  Public Sub CreateAlertEvent(eventType As Integer, Optional am As ActivityManager = Nothing)
    Dim dispAM As Boolean = False
    ' A manager created here is disposed at the end. A manager passed in by the caller is left
    ' open.
    If am Is Nothing Then
      am = New ActivityManager(Me.EmployeeID, True)
      dispAM = True
    End If

    Dim [event] As Activity
    Dim dismissed As Boolean = False
    Dim eid As Integer = GetEventID(Me.ProjectID, eventType)
    ' An existing event is reused and keeps its read and dismissed state, because dismissed stays
    ' True. If the id no longer loads, a new event is added instead.
    If eid <> 0 Then
      dismissed = True
      [event] = am.GetActivity(eid)
      If [event] Is Nothing Then
        [event] = am.AddNew()
      End If
    Else
      [event] = am.AddNew()
    End If

    Dim eventID As Integer
    Select Case eventType
      ' Each case removes the event of the other colour in the same category, so a project never
      ' keeps both yellow and red events of one kind.
      Case 19      'yellow Cost Alert
        eventID = GetEventID(Me.ProjectID, 23)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListYellowCostStaff
      Case 23      'red Cost Alert
        eventID = GetEventID(Me.ProjectID, 19)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListRedCostStaff
      Case 21      'yellow delivery Alert
        eventID = GetEventID(Me.ProjectID, 25)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListYellowCostStaff
      Case 25      'red delivery alert
        eventID = GetEventID(Me.ProjectID, 21)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListRedCostStaff
      Case 20      'yellow fee Alert
        eventID = GetEventID(Me.ProjectID, 24)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListYellowPriceStaff
      Case 24      'red fee alert
        eventID = GetEventID(Me.ProjectID, 20)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListRedPriceStaff
      Case 22      'yellow time alert
        eventID = GetEventID(Me.ProjectID, 26)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListYellowCostStaff
      Case 26      'red time alert
        eventID = GetEventID(Me.ProjectID, 22)
        If eventID > 0 Then
          RunSQL("DELETE FROM tblCurrentEvents WHERE fldEventID = " & eventID)
        End If
        [event].EmployeeID = Me.ActivityListRedCostStaff
    End Select

    [event].EventTypeID = eventType
    [event].CompanyName = GetCompanyName(Me.ContactID)
    [event].ContactID = Me.ContactID

    ' The event date is the active due date when a base due date exists, and otherwise today.
    If DueDate IsNot Nothing Then
      [event].EventDate = Me.ProjectDueDateValue
    Else
      [event].EventDate = Date.Now
    End If
    ' The event time is set to 1:00 on the event date.
    [event].EventTime = New Date([event].EventDate.Year, [event].EventDate.Month, [event].EventDate.Day, 1, 0, 0)
    Select Case eventType
      Case 19      'yellow Cost Alert
        ' The ratios are multiplied by 100 for the text, so a cost ratio of 0.75 gives "YELLOW
        ' COST ALERT 75% - " followed by the project description.
        [event].Description = String.Format("YELLOW COST ALERT {0}% - ", CostPercentage() * 100) & Description
      Case 23      'red Cost Alert
        [event].Description = String.Format("RED COST ALERT {0}% - ", CostPercentage() * 100) & Description
      Case 21      'yellow delivery Alert
        [event].Description = String.Format("YELLOW DELIVERY ALERT - {0} - ", DeliveryDaysLeft) & Description
      Case 25      'red delivery alert
        [event].Description = String.Format("RED DELIVERY ALERT - {0} - ", DeliveryDaysLeft) & Description
      Case 20      'yellow fee alert
        [event].Description = String.Format("YELLOW FEE ALERT {0}% - ", FeePercentage() * 100) & Description
      Case 24      'red fee alert
        [event].Description = String.Format("RED FEE ALERT {0}% - ", FeePercentage() * 100) & Description
      Case 22      'yellow time alert
        [event].Description = String.Format("YELLOW TIME ALERT {0}% - ", HoursPercentage() * 100) & Description
      Case 26      'red time alert
        [event].Description = String.Format("RED TIME ALERT {0}% - ", HoursPercentage() * 100) & Description
      Case Else
        [event].Description = "ALERT - " & Description
    End Select

    ' The yellow types take the yellow activity-list and popup switches, and the red types take
    ' the red ones.
    Select Case eventType
      Case 19, 21, 20, 22      'yellow
        [event].ActivityListOn = CInt(ActivityListYellow)
        [event].PopupOn = PopupReminderYellow
      Case 23, 25, 24, 26      'red
        [event].ActivityListOn = CInt(ActivityListRed)
        [event].PopupOn = PopupReminderRed
      Case Else
        [event].ActivityListOn = 0
        [event].PopupOn = False
    End Select
    [event].CompletedFromActivityList = False
    [event].Deleted = False
    [event].EventFrom = ContactName
    [event].ID = ProjectID
    [event].Notes = Notes
    [event].Priority = nz(Priority, 3)
    [event].BudgetHours = BudgetHours
    ' In a single-line If, all the statements separated by colons belong to Then, so only new
    ' events are reset to unread, not dismissed and not done.
    If Not dismissed Then [event].Unread = True : [event].Dismissed = False : [event].Done = False
    ' Alerts on a completed project are marked done.
    If Completed Then
      [event].Done = True
    End If

    ' When the event is on the activity list, it is listed from today with unit and value 1.
    ' Otherwise ActivityListOn is forced to 0.
    If [event].ActivityListOn Then
      [event].ActivityListUnit = 1
      [event].ActivityListValue = 1

      [event].ActivityListDate = Date.Now.Date()
    Else
      [event].ActivityListOn = 0
    End If

    ' A popup event gets unit and value 1 and a reminder date of today.
    If [event].PopupOn Then
      [event].PopupUnit = 1
      [event].PopupValue = 1

      [event].ReminderDate = Date.Now.Date()
    End If
    am.Save([event])

    If dispAM Then
      am.Dispose()
    End If
  End Sub

  Public Shared Sub DeleteAllAssignments(p As Project)
    ' Deletes every assignment of the project through the assignment manager.
    Using pavcm As New ProjectAssignmentManager(p.ProjectID)
      pavcm.DeleteAll()
    End Using
  End Sub

  ''' <summary>
  ''' Deletes the first note until none are left. This relies on Delete removing the note from the
  ''' collection. Otherwise the loop would never end.
  ''' </summary>
  Public Shared Sub DeleteProjectNotes(p As Project)
    Using pvcnm As New ProjectNotesManager(p.ProjectID)
      Do Until pvcnm.Count = 0
        pvcnm.Delete(pvcnm.First, True)
      Loop
    End Using
  End Sub

  ''' <summary>
  ''' Documents are kept but unlinked: their project id is set to 0. The project's document-event
  ''' relationship rows are deleted.
  ''' </summary>
  Public Shared Sub RemoveDocumentRelationships(p As Project)
    RunSQL("UPDATE tblDocuments SET fldDocumentProjectID = 0 WHERE fldDocumentProjectID = " & p.ProjectID)
    RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldEventTypeID = " & CInt(LinqLayer.Document.EventTypeEnum.Project) & " AND fldEventID = " & p.ProjectID)
  End Sub

  ''' <summary>
  ''' Loads the project by id, recalculates its current status and saves it through the manager. An
  ''' unknown id does nothing.
  ''' </summary>
  Public Shared Sub SetCurrentStatus(ProjectID As Integer, CreatedByID As Integer)
    Using pm As New ProjectManager(ProjectID, CByte(1))
      If pm.Count = 0 Then Exit Sub
      Project.SetCurrentStatus(pm.First, CreatedByID)
      pm.Save()
    End Using
  End Sub

  ''' <summary>
  ''' Copies description, location and employee from the first open, assignable status into the
  ''' project's current-status fields. With no open status, all three become 0. Then it records who
  ''' made the change and raises Save.
  ''' </summary>
  Public Shared Sub SetCurrentStatus(p As Project, CreatedByID As Integer)
    Dim paid As Integer = GetCurrentStatusStatusID(p.ProjectID)

    ' ISNULL makes each column 0 instead of null, so the CInt conversions below do not fail.
    Dim dr As DataRow = ScalarConnection.DRow("SELECT ISNULL(fldStatusDescriptionID, 0) as DescriptionID, ISNULL(fldStatusLocationID, 0) as LocationID, ISNULL(fldStatusEmployeeID, 0) as EmployeeID FROM tblProjectStatus WHERE fldStatusID = " & paid)

    If dr IsNot Nothing Then
      p.CurrentStatusID = CInt(dr("DescriptionID"))
      p.StatusLocationID = CInt(dr("LocationID"))
      p.CurrentStatusRepID = CInt(dr("EmployeeID"))
    Else
      p.CurrentStatusID = 0
      p.StatusLocationID = 0
      p.CurrentStatusRepID = 0
    End If
    p.CurrentStatusCreatedByID = CreatedByID
    p.Save()
  End Sub

  ''' <summary>
  ''' Renews the activity list reminders of the project's open assignments, after the project's
  ''' contact or dates changed (ProjectManager runs it when AssignmentReminderNeedsUpdate is set).
  ''' </summary>
  Public Shared Sub CreateAssignmentReminder(ByVal projectID As Integer, Optional ByVal postponeRefresh As Boolean = False)
    ' Renews the activity-list event for every assignment loaded for the project. postponeRefresh
    ' is passed to each call unchanged.
    Using pam As New ProjectAssignmentManager(projectID, False)
      For Each a As ProjectAssignment In pam
        Utility.CreateActivityListEvent(a, postponeRefresh)
      Next
    End Using
  End Sub

  ''' <summary>
  ''' Shared form of the current-status query. It breaks ties by end date instead of begin time.
  ''' </summary>
  Public Shared Function GetCurrentStatusStatusID(ProjectID As Integer) As Integer
    Return nz(ScalarConnection.RunScalar("SELECT TOP 1 S.fldStatusID FROM tblProjectStatusRelation R INNER JOIN tblProjectStatus S ON S.fldStatusID = R.fldProjectStatusID INNER JOIN valTblProjectStatuses PS ON PS.fldProjectStatusDescID = S.fldStatusDescriptionID INNER JOIN tblEmployees E ON E.fldEmployeeID = S.fldStatusEmployeeID " & "WHERE ISNULL(fldStatusCompleted,0) = 0 AND CanAssign = 1 AND fldProjectID = " & ProjectID & "ORDER BY ISNULL(fldStatusBeginDate, '12/31/2399'), fldStatusEndDate, fldStatusID"), 0)
  End Function

  ''' <summary>
  ''' Returns the assignment description that follows the project's current status in the
  ''' description's list. With the list A, B, C and current B it returns C, with current C it
  ''' returns 0, and with an unknown current status it returns A. A stored status of 1 or less, or
  ''' null, returns the first entry.
  ''' </summary>
  Public Shared Function GetNextUnassignedStatusDescriptionID(ProjectID As Integer) As Integer
    Dim currentStatusIndex As Integer = 0
    Using pm As New ProjectManager(ProjectID, CByte(1))
      If pm.Count = 0 Then Return 0
      Using adm As New AssignmentDescManager(Utility.GetProjectDescriptionID(ProjectID))
        If adm.Count = 0 Then Return 0
        ' The stored status is read from the table, but the loop below matches
        ' pm(0).CurrentStatusID from the loaded copy.
        If nz(DLookup("fldProjectCurrentStatusID", "tblProject", "fldProjectID = " & ProjectID), 1) > 1 Then
          If adm.Count > 0 Then
            For i As Integer = 0 To adm.Count - 1
              If adm(i).ProjectStatusDescID = pm(0).CurrentStatusID Then
                currentStatusIndex = i + 1
                Exit For
              End If
            Next
            If currentStatusIndex = adm.Count Then Return 0
            Return adm(currentStatusIndex).ProjectStatusDescID
          End If
        ElseIf nz(DLookup("fldProjectCurrentStatusID", "tblProject", "fldProjectID = " & ProjectID), 1) <= 1 Then
          Return adm(0).ProjectStatusDescID
        End If
      End Using
    End Using

    Return 0
  End Function

  ''' <summary>
  ''' The same next-status rule, starting from a given current description id. An id that is not in
  ''' the list gives the first entry.
  ''' </summary>
  Public Shared Function GetNextUnassignedStatusDescriptionID(ProjectID As Integer, CurrentStatusDescID As Integer) As Integer
    Dim currentStatusIndex As Integer = 0
    Using pm As New ProjectManager(ProjectID, CByte(1))
      If pm.Count = 0 Then Return 0
      Using adm As New AssignmentDescManager(pm(0).DescriptionID)
        If adm.Count = 0 Then Return 0
        If adm.Count > 0 Then
          For i As Integer = 0 To adm.Count - 1
            If adm(i).ProjectStatusDescID = CurrentStatusDescID Then
              currentStatusIndex = i + 1
              Exit For
            End If
          Next
          If currentStatusIndex = adm.Count Then Return 0
          Return adm(currentStatusIndex).ProjectStatusDescID
        End If
      End Using
    End Using

    Return 0
  End Function

  ''' <summary>
  ''' Hands the lookup to ProjectManager.GetNextProjectStatusID, using the description's
  ''' status-group option. pm(0) is read without a count check, so the project must exist.
  ''' </summary>
  Public Shared Function GetNextAvailableProjectStatusDescriptionID(ProjectID As Integer) As Integer
    Using pm As New ProjectManager(ProjectID, CByte(1))
      Dim pso As New ProjectStatusOptions(pm(0).DescriptionID)
      Return pm.GetNextProjectStatusID(pm(0).DescriptionID, pm(0).CurrentStatusID(), pso.UseStatusGroups)
    End Using
  End Function

  ''' <summary>
  ''' A current status of 0 returns the first description in the list. Otherwise it returns the next
  ''' one, or 0 after the last, under the same rules as GetNextUnassignedStatusDescriptionID.
  ''' </summary>
  Public Shared Function GetNextProjectStatusID(ProjectID As Integer) As Integer
    Dim currentStatusIndex As Integer
    Dim currentProjectStatusDescID As Integer
    Using pm As New ProjectManager(ProjectID, CByte(1))
      If pm.Count = 0 Then Return 0
      currentProjectStatusDescID = pm(0).CurrentStatusID()
      Using adm As New AssignmentDescManager(pm(0).DescriptionID)
        If adm.Count = 0 Then Return 0
        If currentProjectStatusDescID <> 0 Then
          If adm.Count > 0 Then
            For i As Integer = 0 To adm.Count - 1
              If adm(i).ProjectStatusDescID = currentProjectStatusDescID Then
                currentStatusIndex = i + 1
                Exit For
              End If
            Next
            If currentStatusIndex = adm.Count Then Return 0
            Return adm(currentStatusIndex).ProjectStatusDescID
          End If
          Return 0
        Else
          Return adm(0).ProjectStatusDescID
        End If
      End Using
    End Using
  End Function

  ''' <summary>
  ''' Releases the row reference once. Any later property access dereferences Nothing.
  ''' </summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      ProjectTable = Nothing

    End If
    Me.disposedValue = True
  End Sub

#Region "IComparable Support"

  ''' <summary>
  ''' Sorts by ProjectID, and any project sorts after Nothing.
  ''' </summary>
  Public Overloads Function CompareTo(other As Project) As Integer Implements IComparable(Of Project).CompareTo

    If other Is Nothing Then
      Return 1
    Else
      Return Me.ProjectID.CompareTo(other.ProjectID)
    End If

  End Function

#End Region

End Class
