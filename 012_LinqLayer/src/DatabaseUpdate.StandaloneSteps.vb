' Holds standalone data-migration routines, each marked with CustomFunctionAttribute as a visible
' custom function, that repair or convert rows in the SQL Server database outside the main update
' run. Many issue one SQL statement through Utility.RunSQL or ScalarConnection.RunSql. Others read
' rows with a SqlDataReader into in-memory lists, close the connection, and then write back one
' statement per item. A few work through manager objects (BudgetInfoManager,
' ProjectAssignmentManager, DocumentManager, DocEventRelationshipManager) that load entities,
' change them and save each one while showing progress through Utility.DisplayProgress and
' HideProgress. The methods do not call one another, and the only state they share is the
' processed list, which FixAssignmentDates uses to skip a second run on the same instance.
Partial Public Class DatabaseUpdate
   Implements IDisposable

#Region "Class Variables"
   ''' <summary>
   ''' Markers of steps already done on this instance; FixAssignmentDates checks for and adds
   ''' "{FixAssignmentDates}" so a repeat call does nothing.
   ''' </summary>
   Private processed As List(Of String)
#End Region

#Region "Methods run separately from the database update process"
   ''' <summary>
   ''' Turns the sixteen user-defined captions on the current company's info row into ContactGroups
   ''' rows, then links each contact to the group of every label flag it has set. Captions are keyed
   ''' 1 to 16 so that a caption's key equals the column position of its matching flag in mySql2,
   ''' where position 0 is fldContactID.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateContactGroupsTable()
      Dim groups As New Dictionary(Of Integer, String)()
      Dim links As New List(Of Integer())()

      ' ISNULL turns a missing caption into an empty string, so the blank test below skips it. The
      ' column order must stay aligned with mySql2: caption column k pairs with flag column k + 1.
      Dim mySql As String = "SELECT ISNULL(fldUDOrganizerCaption, '')" _
           & ", ISNULL(fldUDPayrollCaption, '')" _
           & ", ISNULL(fldUDSalesCaption, '')" _
           & ", ISNULL(fldUDEstimateCaption, '')" _
           & ", ISNULL(fldUDAccountingCaption, '')" _
           & ", ISNULL(fldUDTaxCaption, '')" _
           & ", ISNULL(fldUDPersonalCaption, '')" _
           & ", ISNULL(fldUDMarketingCaption, '')" _
           & ", ISNULL(fldUD1Caption, '')" _
           & ", ISNULL(fldUD2Caption, '')" _
           & ", ISNULL(fldUD3Caption, '')" _
           & ", ISNULL(fldUD4Caption, '')" _
           & ", ISNULL(fldUD5Caption, '')" _
           & ", ISNULL(fldUD6Caption, '')" _
           & ", ISNULL(fldUD7Caption, '')" _
           & ", ISNULL(fldUD8Caption, '')" _
         & " FROM tblMyCompanyInfo" _
        & " WHERE fldCompanyID =  " & OTMy.MyNamespace.CompanyID
      Dim cmd As SqlClient.SqlCommand
      Dim reader As SqlClient.SqlDataReader

      ' Missing flags come back as 'false', which the loop below treats as not set; a flag counts
      ' only when its text, lower-cased, is "true".
      Dim mySql2 As String = "SELECT fldContactID" _
           & ", ISNULL(fldOrganizerLabel, 'false')" _
           & ", ISNULL(fldPayrollLabel, 'false')" _
           & ", ISNULL(fldSalesTaxReturnLabel, 'false')" _
           & ", ISNULL(fldEstimateLabel, 'false')" _
           & ", ISNULL(fldAccountingLabel, 'false')" _
           & ", ISNULL(fldTaxLabel, 'false')" _
           & ", ISNULL(fldPersonalLabel, 'false')" _
           & ", ISNULL(fldMarketingLabel, 'false')" _
           & ", ISNULL(fldUD1Label, 'false')" _
           & ", ISNULL(fldUD2Label, 'false')" _
           & ", ISNULL(fldUD3Label, 'false')" _
           & ", ISNULL(fldUD4Label, 'false')" _
           & ", ISNULL(fldUD5Label, 'false')" _
           & ", ISNULL(fldUD6Label, 'false')" _
           & ", ISNULL(fldUD7Label, 'false')" _
           & ", ISNULL(fldUD8Label, 'false')" _
         & " FROM tblContacts" _
        & " WHERE fldCompanyID = " & OTMy.MyNamespace.CompanyID

      ' Both queries share this one connection, so the first reader is closed before the second
      ' command is executed on it.
      Using cn As New SqlClient.SqlConnection(Utility.GetSQLConnectionString(ConnectionTimeoutValues.RegX))
         'get groups from my company info record
         cmd = New SqlClient.SqlCommand(mySql, cn)
         cn.Open()

         reader = cmd.ExecuteReader()

         If reader.HasRows = True Then
            While reader.Read()
               ' Example: a payroll caption of "Payroll" at index 1 is stored as groups(2),
               ' matching fldPayrollLabel at column 2 of mySql2. If more than one company row is
               ' returned, later rows overwrite the same keys.
               For i As Integer = 0 To 15 'loop through all 16 caption fields returned
                  'now see if the field is populated and construct our list of fields as we go
                  If reader(i) = "" Then
                     'this one has no caption so skip it
                  Else
                     groups(i + 1) = reader(i) 'add caption to the list of groups to create at the end, under the flag position of mySql2
                  End If
               Next
            End While
         End If

         reader.Close()

         'get relationships from contacts table
         cmd = New SqlClient.SqlCommand(mySql2, cn)

         reader = cmd.ExecuteReader()

         If reader.HasRows = True Then
            While reader.Read()
               ' A contact with several flags set adds one link per flag, so a single contact can
               ' join several groups.
               For i As Integer = 1 To 16 'only loop through 16 of the 17 fields, ignore first one which is the ID
                  'next see if any have the appropriate field labeled True
                  If reader(i).ToString.ToLower = "true" Then
                     ' Each link is {column position, contact ID}. For example, {3, 42} means
                     ' contact 42 has its third flag, fldSalesTaxReturnLabel, set.
                     links.Add({i, CInt(reader(0))}) 'add to the list of what to link to each contact including the contact ID (reader(0))
                  End If
               Next
            End While
         End If

         reader.Close()
         cmd.Dispose()
         cn.Close()
      End Using


      'CREATE THE GROUPS WE DREW FROM OUR FIELDS ABOVE, keeping each new group's ID under its flag position
      Dim groupIDs As New Dictionary(Of Integer, Integer)()
      ' Each caption is inserted with its apostrophes doubled, then its new ID is read back as the
      ' highest ContactGroupID carrying that caption. That is the row just inserted when IDs grow
      ' with each insert, and it is stored under the caption's flag position.
      For Each group In groups
         Utility.RunSQL("insert into ContactGroups values ('" & group.Value.Replace("'", "''") & "', 'true')")
         groupIDs(group.Key) = CInt(Utility.DLookup("MAX(ContactGroupID)", "ContactGroups", "Caption = @p0", New SqlClient.SqlParameter("@p0", group.Value)))
      Next

      'NOW LINK CONTACTS TO THESE GROUPS; a flag whose caption is blank has no group
      For Each link In links
         ' Links whose flag position has no created group are dropped. For example, if
         ' fldUDSalesCaption is blank there is no key 3, so a link {3, 42} inserts nothing.
         If groupIDs.ContainsKey(link(0)) Then Utility.RunSQL("insert into ContactGroupContact (ContactGroupID, ContactID) values (@p0, @p1)", New SqlClient.SqlParameter("@p0", groupIDs(link(0))), New SqlClient.SqlParameter("@p1", link(1)))
      Next

   End Sub

   ''' <summary>
   ''' Adds to valTblTitle every non-blank title used in tblAltContacts or tblContacts that
   ''' valTblTitle does not already hold. The values list holds only the existing lookup titles and
   ''' serves as the exclusion set for the other two reads.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateContactTitles()
      Dim values As New List(Of String)
      Dim tmpValues As New List(Of String)
      Dim newValues As New List(Of String)

      Dim mySql1 As String = "SELECT DISTINCT fldTitle FROM valTblTitle ORDER BY fldTitle" _
                           , mySql2 As String = "SELECT DISTINCT fldTitle FROM tblAltContacts ORDER BY fldTitle" _
                           , mySql3 As String = "SELECT DISTINCT fldTitle FROM tblContacts ORDER BY fldTitle"

      Dim cmd As SqlClient.SqlCommand
      Dim reader As SqlClient.SqlDataReader


      Using cn As New SqlClient.SqlConnection(Utility.GetSQLConnectionString(ConnectionTimeoutValues.RegX))
         cmd = New SqlClient.SqlCommand(mySql1, cn)
         cn.Open()

         reader = cmd.ExecuteReader()

         If reader.HasRows = True Then
            While reader.Read()
               ' Blank titles and titles already collected are skipped, so values holds each
               ' existing lookup title once.
               If Utility.nz(reader(0), "") <> "" AndAlso Not values.Contains(reader(0)) Then
                  values.Add(reader(0))
               End If
            End While
         End If

         reader.Close()
         cmd = New SqlClient.SqlCommand(mySql2, cn)
         reader = cmd.ExecuteReader()

         If reader.HasRows = True Then
            While reader.Read()
               ' Collects titles from alternate contacts that are not yet in the lookup table.
               If Utility.nz(reader(0), "") <> "" AndAlso Not tmpValues.Contains(reader(0)) AndAlso Not values.Contains(reader(0)) Then
                  tmpValues.Add(reader(0))
               End If
            End While
         End If

         reader.Close()
         cmd = New SqlClient.SqlCommand(mySql3, cn)
         reader = cmd.ExecuteReader()

         If reader.HasRows = True Then
            While reader.Read()
               ' Collects titles from main contacts that are not yet in the lookup table, kept
               ' separate from tmpValues until the merge below.
               If Utility.nz(reader(0), "") <> "" AndAlso Not newValues.Contains(reader(0)) AndAlso Not values.Contains(reader(0)) Then
                  newValues.Add(reader(0))
               End If
            End While
         End If


         reader.Close()
         cmd.Dispose()
         cn.Close()
      End Using


      ' Merges the alternate-contact titles into newValues without duplicates, so a title used in
      ' both contact tables is inserted only once.
      For Each value As String In tmpValues
         If Not newValues.Contains(value) Then
            newValues.Add(value)
         End If
      Next

      ' Sorting sets the insert order, so new lookup rows are added alphabetically.
      newValues.Sort()
      For Each value As String In newValues
         ' The positional VALUES list supplies the title, 1 and NULL, so it depends on
         ' valTblTitle's column order; apostrophes are doubled to keep the literal intact.
         Utility.RunSQL("INSERT INTO valTblTitle VALUES ( '" & value.Replace("'", "''") & "', 1, NULL )")
      Next

   End Sub

   ''' <summary>
   ''' Fills both extension due dates on projects whose description has a second due-date month and
   ''' whose first extension date is still NULL. The dates are built from the description's second
   ''' and third month/day values in the project's due-date year, or the following year when the
   ''' description's first due month is not earlier than the extension month.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Sets extention due dates on projects where the extentions did not roll over with the project")>
   Public Sub UpdateExtentionDueDates()

      ' DATEADD(MONTH, (year - 1900) * 12 + m - 1, 0) gives the first day of month m in that year,
      ' and adding days - 1 gives the day. Example: month 4, day 15 gives April 15. Weekend
      ' shifting depends on DATEPART(dw), where the default DATEFIRST setting makes 1 Sunday and 7
      ' Saturday. Mode 1 moves forward to Monday, mode 2 moves back to Friday, and NULL or 0 keeps
      ' the date. Any other fldSkipDaysOff value matches no branch, so the column is set to NULL.
      ScalarConnection.RunSql("UPDATE P " & _
         " SET fldProject1stExtentionDueDate = CASE " & _
               " WHEN ISNULL(fldSkipDaysOff, 0) = 0 THEN FirstExtDueDate " & _
               " WHEN fldSkipDaysOff = 1 THEN " & _
                  " CASE " & _
                  " WHEN DATEPART( dw, FirstExtDueDate ) = 1 THEN dateadd( dd, 1, FirstExtDueDate ) " & _
                  " WHEN DATEPART( dw, FirstExtDueDate ) = 7 THEN dateadd( dd, 2, FirstExtDueDate ) " & _
                  " ELSE FirstExtDueDate END " & _
               " WHEN fldSkipDaysOff = 2 THEN " & _
                  " CASE " & _
                  " WHEN DATEPART( dw, FirstExtDueDate ) = 1 THEN DATEADD( dd, -2, FirstExtDueDate ) " & _
                  " WHEN DATEPART( dw, FirstExtDueDate ) = 7 THEN DATEADD( dd, -1, FirstExtDueDate ) " & _
                  " ELSE FirstExtDueDate END " & _
            " END, fldProject2ndExtentionDueDate = CASE " & _
               " WHEN ISNULL(fldSkipDaysOff, 0) = 0 THEN SecondExtDueDate " & _
               " WHEN fldSkipDaysOff = 1 THEN " & _
                  " CASE " & _
                  " WHEN DATEPART( dw, SecondExtDueDate ) = 1 THEN DATEADD( dd, 1, SecondExtDueDate ) " & _
                  " WHEN DATEPART( dw, SecondExtDueDate ) = 7 THEN DATEADD( dd, 2, SecondExtDueDate ) " & _
                  " ELSE SecondExtDueDate END " & _
               " WHEN fldSkipDaysOff = 2 THEN " & _
                  " CASE " & _
                  " WHEN DATEPART( dw, SecondExtDueDate ) = 1 THEN DATEADD( dd, -2, SecondExtDueDate ) " & _
                  " WHEN DATEPART( dw, SecondExtDueDate ) = 7 THEN DATEADD( dd, -1, SecondExtDueDate ) " & _
                  " ELSE SecondExtDueDate END " & _
            " END " & _
       " FROM ( " & _
                     " select " & _
                        " CASE WHEN fldProjectDescFirstDueDateMonths < fldProjectDescSecondDueDateMonths THEN DATEADD(DAY, fldProjectDescSecondDueDateDays - 1, " & _
                                               "DATEADD(MONTH,((YEAR(fldProjectDueDate) - 1900) * 12) + fldProjectDescSecondDueDateMonths - 1, 0)) " & _
                           "ELSE DATEADD(DAY, fldProjectDescSecondDueDateDays - 1, DATEADD(MONTH,((YEAR(fldProjectDueDate) + 1 - 1900) * 12) + fldProjectDescSecondDueDateMonths - 1, 0)) " & _
                        "END AS [FirstExtDueDate], " & _
                        "CASE WHEN fldProjectDescFirstDueDateMonths < fldProjectDescThirdDueDateMonths THEN DATEADD(DAY, fldProjectDescThirdDueDateDays - 1, " & _
                                                "DATEADD(MONTH,((YEAR(fldProjectDueDate) - 1900) * 12) + fldProjectDescThirdDueDateMonths - 1, 0)) " & _
                           "ELSE DATEADD(DAY, fldProjectDescThirdDueDateDays - 1, DATEADD(MONTH,((YEAR(fldProjectDueDate) + 1 - 1900) * 12) + fldProjectDescThirdDueDateMonths - 1, 0)) " & _
                        "END AS [SecondExtDueDate] " & _
                        ", P.* " & _
                     " from tblProject P " & _
                        " INNER JOIN valTblProjectDescriptions PD ON P.fldProjectDescriptionID = PD.fldProjectDescID " & _
                        " WHERE ISNULL(fldProjectDescSecondDueDateMonths, 0) > 0 " & _
                        " AND fldProject1stExtentionDueDate IS NULL " & _
                  ") P " & _
             " INNER JOIN valTblProjectDescriptions PD ON P.fldProjectDescriptionID = PD.fldProjectDescID ")

   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the default value for Always use this date to true for any projects the user has not set the values for already.")>
   Public Sub SetAlwaysUseThisDateDefault()

      ' Only NULL values are changed, so a description a user set to 0 keeps it, and running this
      ' again does no harm.
      ScalarConnection.RunSql("UPDATE valTblProjectDescriptions SET AlwaysUseThisDate = 1 WHERE AlwaysUseThisDate IS NULL")

   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Sets the ContactTypeID = 1 for all contacts in the contact groups so they are all a main contact.")>
   Public Sub UpdateContactGroupTypeID()
      ' There is no WHERE clause, so every group membership is overwritten with type 1, including
      ' rows already set to another type.
      Utility.RunSQL("UPDATE ContactGroupContact SET ContactTypeID = 1")
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateBudgetRollOverOption()
      ' Both statements together cover every row: a NULL or 0 rollover flag maps to option 1, and
      ' any other value maps to option 2.
      Utility.RunSQL("UPDATE tblMyCompanyInfo2 SET BudgetRollOverOption = 1 WHERE ISNULL(RollOverBudgetActuals, 0) = 0")
      Utility.RunSQL("UPDATE tblMyCompanyInfo2 SET BudgetRollOverOption = 2 WHERE ISNULL(RollOverBudgetActuals, 0) <> 0")
   End Sub

   ''' <summary>
   ''' Rebuilds assignment begin and completed dates. When tblDBVersion has a row at or above the
   ''' version named in the lookup, it runs one automatic recalculation. Otherwise it asks the user
   ''' which date to derive, first moving the old dates into their new fields.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Updates assignment dates to use new rules")>
   Public Sub FixAssignmentDates()
      ' The marker lets a second call on the same instance skip all the work below.
      If Not processed.Contains("{FixAssignmentDates}") Then
         ' fldVersion is compared as text, so the check relies on version strings sorting in the
         ' same order as the versions they name.
         If Utility.nz(Utility.DLookup("count( fldVersionUpdateID )", "tblDBVersion", "fldVersion >= '2012.058'"), 0) > 0 Then
            ' The begin date is computed by subtracting the reminder value from the end date in
            ' units of 1 minute, 2 hour, 4 week, 5 month, or days for any other unit, including
            ' NULL. Example: unit 2, value 3 and an end of 10:00 give a begin of 07:00. A
            ' completed status with no completed date takes the first non-null of the two earliest
            ' time-card dates, the project's completion date, the end date, or the begin date. All
            ' right-hand sides read the values the row had before the update.
            Utility.RunSQL("update s set " &
                           "fldStatusBeginDate = " &
                           "case fldStatusReminderUnit " &
                           "when 1 then dateadd( minute, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                           "when 2 then dateadd( hour, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                           "when 4 then dateadd( week, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                           "when 5 then dateadd( month, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                           "else dateadd( day, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                           "end " &
                           ", fldStatusCompletedDate = " &
                           "case " &
                           "when fldStatusCompletedDate is null then coalesce( t.completed_date, t2.completed_date, p.fldProjectCompleteDate, fldStatusEndDate, fldStatusBeginDate ) " &
                           "else fldStatusCompletedDate " &
                           "end " &
                           "from tblProjectStatus s " &
                           "inner join tblProjectStatusRelation r on r.fldProjectStatusID = s.fldStatusID " &
                           "inner join tblProject p on p.fldProjectID = r.fldProjectID " &
                           "left join ( select fldTimeCardSourceID as status_id, min( fldTimeCardDate ) as completed_date from tblTimeCard where fldTimeCardSource = 833 group by fldTimeCardSourceID ) t on t.status_id = s.fldStatusID " &
                           "left join ( select fldStatusID as status_id, min( fldTimeCardDate ) as completed_date from tblTimeCard group by fldStatusID ) t2 on t2.status_id = s.fldStatusID " &
                           "where s.fldStatusCompleted = 1")
         Else
            ' ShowDialog is modal, so no SQL runs until the user closes the prompt.
            Dim prompt As New FixAssignmentDatesUpdatePrompt()
            prompt.ShowDialog()

            If prompt.DialogResult = DialogResult.OK Then
               'common update...update assignment Started date if setting on status start date
               Utility.RunSQL("update tblProjectStatus " &
                              "set fldStatusCompletedDate = fldStatusEndDate " &
                              "where fldStatusEndDate is not null " &
                              "and fldStatusCompletedDate is null")
               ' This has no WHERE clause, so every row's end date takes its begin date. The
               ' completed-date copy above must run first, or the old end dates would be lost.
               Utility.RunSQL("update tblProjectStatus set fldStatusEndDate = fldStatusBeginDate")

               ' Select Case True runs only the first checked option; if neither is checked, only
               ' the two common updates above are applied.
               Select Case True
                  Case prompt.rbCalcBegin.Checked  'update all assignment begin dates
                     ' Derives the begin date backwards from the end date, which now holds the old
                     ' begin date. Example: unit 4, value 2 puts the begin date two weeks earlier.
                     Utility.RunSQL("update tblProjectStatus " &
                                    "set fldStatusBeginDate = " &
                                    "case fldStatusReminderUnit " &
                                    "when 1 then dateadd( minute, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                                    "when 2 then dateadd( hour, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                                    "when 4 then dateadd( week, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                                    "when 5 then dateadd( month, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                                    "else dateadd( day, isnull( fldStatusReminderValue, 0 ) * -1, fldStatusEndDate ) " &
                                    "end " &
                                    "where fldStatusReminderOn = 1 " &
                                    "and fldStatusBeginDate is not null")
                  Case prompt.rbCalcDue.Checked   'update all assignment due dates
                     ' Derives the end date forwards from the begin date with the same unit codes,
                     ' only for rows with reminders on and a begin date present.
                     Utility.RunSQL("update tblProjectStatus " &
                                    "set fldStatusEndDate = " &
                                    "case fldStatusReminderUnit " &
                                    "when 1 then dateadd( minute, isnull( fldStatusReminderValue, 0 ), fldStatusBeginDate ) " &
                                    "when 2 then dateadd( hour, isnull( fldStatusReminderValue, 0 ), fldStatusBeginDate ) " &
                                    "when 4 then dateadd( week, isnull( fldStatusReminderValue, 0 ), fldStatusBeginDate ) " &
                                    "when 5 then dateadd( month, isnull( fldStatusReminderValue, 0 ), fldStatusBeginDate ) " &
                                    "else dateadd( day, isnull( fldStatusReminderValue, 0 ), fldStatusBeginDate ) " &
                                    "end " &
                                    "where fldStatusReminderOn = 1 " &
                                    "and fldStatusBeginDate is not null")
               End Select
            Else
               ' Stops the update run, because the caller sees OperationCanceledException rather
               ' than a silently skipped step.
               Throw New OperationCanceledException("Database update cancelled.")
            End If
         End If

         ' The marker is added after either path, so the dates are not recalculated twice on this
         ' instance.
         processed.Add("{FixAssignmentDates}")
      End If
   End Sub

   ''' <summary>
   ''' Moves each BudgetInfo's hours and dollars onto project assignments. It creates a new
   ''' assignment when the budget item has no linked assignment and updates the matching assignment
   ''' when it has one, then saves every assignment the manager holds. Progress runs to 30% for the
   ''' evaluation pass and from 30% to 100% for the save pass.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Convert existing budget items to new system.")>
   Public Sub ConvertExistingBudgetItems()
      Dim mgr As New BudgetInfoManager()

      If mgr.Count > 0 Then
         ' linkMax is only the progress-bar scale; both passes convert their counts into fractions
         ' of it.
         Dim linkCaption As String = "Evaluating Budget Items...",
             linkMax As Integer = 100000

         Utility.DisplayProgress(linkCaption, linkMax, 0, True, True)

         ' LoadAll lets the lookup below see every assignment, and new ones are added to this same
         ' manager, so the save loop covers both.
         Dim pam As New ProjectAssignmentManager(LinqLayer.Load_Type.LoadAll)
         Dim counter As Integer = 0
         For Each binfo As BudgetInfo In mgr
            Dim pasg As ProjectAssignment
            Dim assignmentID As Integer = binfo.ProjectAssignmentID

            ' A ProjectAssignmentID of 0 means the budget item has no assignment yet, so one is
            ' built from the budget item's project, description, employee and work code.
            If assignmentID = 0 Then
               pasg = pam.AddNew()
               pasg.ProjectID = binfo.ProjectID
               pasg.DescriptionID = binfo.AssignmentID
               pasg.EmployeeID = binfo.EmployeeID
               pasg.WorkCodeID = binfo.WorkCodeID
               pasg.TimeEstimate = binfo.Hours
               pasg.BudgetDollars = binfo.Dollars

               If Utility.ProjectIsCompleted(binfo.ProjectID) Then
                  pasg.Completed = True
                  pasg.CompletedDate = Utility.GetProjectCompletedDate(binfo.ProjectID)
               End If

               ' New assignments get no begin or end date; only completed projects get a completed
               ' date.
               pasg.BeginDate = Nothing
               pasg.EndDate = Nothing
            Else
               ' Budget items are matched through StatusID. If no assignment matches, the budget
               ' item's figures are not applied anywhere.
               pasg = (From pa As ProjectAssignment In pam
                       Where pa.StatusID = assignmentID).FirstOrDefault()

               If pasg IsNot Nothing Then
                  pasg.TimeEstimate = binfo.Hours
                  pasg.BudgetDollars = binfo.Dollars
               End If
            End If

            'update progress
            counter += 1
            ' "/" is floating-point division here. Example: 50 of 200 items gives 50 / 200 * 0.3 *
            ' 100000 = 7500.
            Utility.DisplayProgress(linkCaption, linkMax, CType(counter / mgr.Count * 0.3 * linkMax, Integer), True, True)
         Next

         counter = 0
         For Each pasg As ProjectAssignment In pam
            ' Every loaded assignment is saved, including ones this method did not change.
            pam.Save(pasg)
            counter += 1
            ' Example: 500 of 1000 saved gives 30000 + 0.5 * 70000 = 65000.
            Utility.DisplayProgress(linkCaption, linkMax, CType((0.3 * linkMax) + (counter / pam.Count * 0.7 * linkMax), Integer), True, True)
         Next

         Utility.HideProgress()
      End If
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub SetDefaultAddToActivityList()
      ' There is no WHERE clause, so every project description is overwritten, including ones
      ' users had already set.
      Utility.RunSQL("UPDATE valtblProjectDescriptions SET AddToActivityList = 1, ActivityListInterval = 5")
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateFileNameDefaults()
      ' IDENTITY_INSERT is switched on so the five rows get fixed IDs 1 to 5, and is switched off
      ' at the end of the same batch. Rows 4 and 5 name no merge-field column, so that column
      ' takes its default.
      Utility.RunSQL("SET Identity_Insert tblFileNames ON " &
                     "INSERT INTO tblFileNames (fldFileNameID, fldFileNameDesc, fldFileNameMergeFields) " &
                     "VALUES (1, 'Source Document', '<<Date>>') " &
                     "INSERT INTO tblFileNames (fldFileNameID, fldFileNameDesc, fldFileNameMergeFields) " &
                     "VALUES (2, 'Individual Return', '<<Account Number>>') " &
                     "INSERT INTO tblFileNames (fldFileNameID, fldFileNameDesc, fldFileNameMergeFields) " &
                     "VALUES (3, 'Payroll Processing', '<<Company Name>>') " &
                     "INSERT INTO tblFileNames (fldFileNameID, fldFileNameDesc) " &
                     "VALUES (4, 'Bookkeeping') " &
                     "INSERT INTO tblFileNames (fldFileNameID, fldFileNameDesc) " &
                     "VALUES (5, 'POA') " &
                     "SET Identity_Insert tblFileNames OFF")
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub ResetDepartmentTables()
      ' Both tables are emptied completely, and TRUNCATE also resets any identity seed they have.
      Utility.RunSQL("truncate table tblWorkCodeDeptRelationships " &
                     "truncate table valTblWorkCodeDepts")
   End Sub

   ''' <summary>
   ''' Makes sure each document that has a project ID above 0 has a project-type
   ''' DocEventRelationship to that project, adding one only when none exists.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateDocEventRelationships()
      Dim mgr As New DocumentManager(False)

      If mgr IsNot Nothing AndAlso mgr.Count > 0 Then
         Dim counter As Integer = 0
         For Each doc As Document In mgr
            If Utility.nz(doc.ProjectID, 0) > 0 Then
               ' A relationship manager is loaded per project and disposed when that document is
               ' done.
               Using derm As New DocEventRelationshipManager(doc.ProjectID.Value, OTEventType.Project)
                  ' The existence check keeps re-runs from creating duplicate links for the same
                  ' document and project.
                  If Not derm.Any(Function(existing As DocEventRelationship) existing.EventTypeID = OTEventType.Project AndAlso existing.DocumentID = doc.DocumentID AndAlso existing.EventID = doc.ProjectID) Then
                     Dim der As DocEventRelationship
                     der = derm.AddNew()
                     der.EventTypeID = OTEventType.Project
                     der.DocumentID = doc.DocumentID
                     der.EventDesc = "Project"
                     der.EventID = doc.ProjectID.Value
                     derm.Save(der)
                  End If
               End Using
            End If
            counter += 1
            ' The counter also advances for documents without a project, so the bar still reaches
            ' mgr.Count.
            Utility.DisplayProgress("Updating Document Relationships", mgr.Count, counter, False, True)
         Next
         Utility.HideProgress()
      End If
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub ValidateOverrides()
      ' The SQL comes from the script named ValidateOverrides.sql and is run as a single call.
      Utility.RunSQL(Utility.GetSQLScript("ValidateOverrides.sql"))
   End Sub

   ''' <summary>
   ''' Resets project received dates from their statuses, but only when a specific tblDBVersion row
   ''' exists, the company's auto-create-received setting is on, and projects created after the
   ''' cutoff date exist. At least 90% of those projects must also have a received date after that
   ''' cutoff.
   ''' </summary>
   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub FixProjectReceivedDate()
      If Utility.nz(Utility.DCount("fldVersionUpdateID", "tblDBVersion", "fldVersion = " & 2012.085), 0) > 0 Then
         If MyCompany.Cache().MyCompany2.AutoCreateProjectReceivedOnStatus Then
            ' This count must be above 0 before the ratio below is taken, which keeps the division
            ' from dividing by zero.
            If Utility.nz(Utility.DCount("fldProjectID", "tblProject", "fldCreatedDate > '7/30/2012'"), 0) > 0 Then
               Dim recentReceivedDates As Integer = Utility.nz(Utility.DCount("fldProjectID", "tblProject", "fldCreatedDate > '7/30/2012'"), 0)

               'only run if 90% of projects received dates have not been blanked by them using the change of estimate features and if 90% of projects have been received since the auto received did not work for once they used the change of estimate functionality
               If Utility.nz(Utility.DCount("fldProjectID", "tblProject", " fldProjectReceivedDate > '7/30/2012'"), 0) / recentReceivedDates >= 0.9 Then
                  ' Sets each project's received date to its statuses' earliest created date, else
                  ' earliest begin date, else earliest end date. If all three are NULL, it falls
                  ' back to the project's own fldCreatedDate. Only projects that have at least one
                  ' status are touched.
                  Utility.RunSQL("UPDATE P " &
                              "SET fldProjectReceivedDate = " &
                                 "CASE WHEN CreatedDate IS NOT NULL " &
                                    "THEN CreatedDate " &
                                    "ELSE fldCreatedDate " &
                                 "END " &
                              "FROM tblProject P " &
                                 "INNER JOIN (SELECT fldProjectID " &
                                                   ", CASE WHEN MIN(fldCreatedDate) IS NOT NULL " &
                                                               "THEN MIN(fldCreatedDate) " &
                                                           "WHEN MIN(fldStatusBeginDate) IS NOT NULL " &
                                                               "THEN MIN(fldStatusBeginDate) " &
                                                           "WHEN MIN(fldStatusEndDate) IS NOT NULL " &
                                                               "THEN MIN(fldStatusEndDate) " &
                                                      "END AS CreatedDate " &
                                              "FROM tblProjectStatus S " &
                                                 "INNER JOIN tblProjectStatusRelation R ON R.fldProjectStatusID = S.fldStatusID " &
                                              "GROUP BY fldProjectID ) S ON S.fldProjectID = P.fldProjectID")
                  ' Runs after the update above and blanks the received date on projects with no
                  ' status relation at all.
                  Utility.RunSQL("UPDATE P " &
                              "SET fldProjectReceivedDate = NULL " &
                              "FROM tblProject P " &
                                 "LEFT JOIN tblProjectStatusRelation R ON R.fldProjectID = P.fldProjectID " &
                              "WHERE R.fldProjectID IS NULL")
               End If
            End If
         End If
      End If
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True, Description:="Update the actual hours field in the assignment to match the total amount of the timecards associated to it, if any exist.")>
   Public Sub UpdateAssignmentActualHours()
      ' Sets each assignment's actual time to the sum of its time cards. The inner join leaves
      ' assignments with no time cards unchanged.
      Utility.RunSQL("UPDATE P " &
                     "SET fldStatusTimeActual = Actual " &
                     "FROM tblProjectStatus P " &
                        "INNER JOIN ( SELECT fldProjectStatusID " &
                                          ", SUM(fldTimeCardTotalTime) AS Actual " &
                                       "FROM tblTimeCard " &
                                       "GROUP BY fldProjectStatusID " &
                                    ") T ON T.fldProjectStatusID = P.fldStatusID")
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub RemoveBlankDocumentRelations()
      ' Finds relation rows whose document no longer exists, using a left join with a NULL check.
      Dim mySql As String = "SELECT fldDocRelationID " _
        & "FROM tblDocumentEventRelationship DER " _
           & "LEFT JOIN tblDocuments D ON D.fldDocumentID = DER.fldDocumentID " _
        & "WHERE D.fldDocumentID IS NULL "
      Dim bad As New List(Of Integer)
      Dim reader As SqlClient.SqlDataReader

      Using cn As New SqlClient.SqlConnection(Utility.GetSQLConnectionString(ConnectionTimeoutValues.RegX))
         Dim cmd As New SqlClient.SqlCommand(mySql, cn)
         cn.Open()
         reader = cmd.ExecuteReader()

         If reader.HasRows Then
            While reader.Read()
               ' IDs are buffered first, and the deletes run only after the reader and connection
               ' are released.
               bad.Add(CInt(reader(0)))
            End While
         End If
      End Using

      For Each badDocID As Integer In bad
         ' Deletes one relation per call by its integer ID.
         Utility.RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldDocRelationID = " & badDocID)
      Next
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateProjectNoteRights()
      ' Changes both rights columns' data type to BIT in place; existing values must be
      ' convertible for the ALTER to succeed.
      Utility.RunSQL("ALTER TABLE tblEmployees ALTER COLUMN ProjectNoteEdit BIT")
      Utility.RunSQL("ALTER TABLE tblEmployees ALTER COLUMN ProjectNoteDelete BIT")
   End Sub

   <CustomFunctionAttribute(IsCustomFunction:=True, IsVisible:=True)>
   Public Sub UpdateContactCountries()
      ' A numeric fldCountry is treated as a country ID and replaced with that country's name.
      ' With the left join, an ID with no matching country sets the field to NULL.
      Utility.RunSQL("update tblContacts set fldCountry = c.fldCountryName from tblContacts left join valTblCountries c on c.fldCountryID = fldCountry where ISNUMERIC(fldCountry) = 1")
   End Sub

#End Region

End Class
