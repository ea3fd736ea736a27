' Looks up single values and descriptions for projects, statuses, contact and entity types, custom
' captions, employees and companies. Most lookups are parameterized DLookup calls wrapped in nz,
' so a missing row or null yields a fallback of 0, an empty string or False. Company-level
' settings come from MyCompany.Cache, keyed by a company ID resolved from the current contact or
' employee. GetPayPeriod turns any date into the end date of its pay period, using the company's
' period type and anchor dates. GetAltContacts loads alternate contacts either directly or on a
' background task that fills a ContactName later.
Imports LinqLayer.ProjectExtensions
Imports OTP.DataLayer
Imports LinqLayer.ContactManagementExtensions
Partial Public Module Utility

    ''' <summary>
    ''' Returns 0 when the status has no row in the project relation table.
    ''' </summary>
    Public Function GetStatusProjectID(ByVal StatusID As Integer) As Integer
        Return nz(DLookup("fldProjectID", "tblProjectStatusRelation", "fldProjectStatusID = @p0", New SqlClient.SqlParameter("@p0", StatusID)), 0)
    End Function

    ''' <summary>
    ''' Returns 0 when no status row matches or its description ID is null.
    ''' </summary>
    Public Function GetStatusDescriptionID(ByVal StatusID As Integer) As Integer
        Return nz(DLookup("fldStatusDescriptionID", "tblProjectStatus", "fldStatusID = @p0", New SqlClient.SqlParameter("@p0", StatusID)), 0)
    End Function

    ''' <summary>
    ''' True when the last entry of the group loaded for pDescriptionID has aDescriptionID as its
    ''' ProjectStatusID. The group must hold at least one item, since an empty group makes the index
    ''' -1. The Using block disposes the manager before the result is returned.
    ''' </summary>
    Public Function IsLastAssignment(ByVal aDescriptionID As Integer, ByVal pDescriptionID As Integer) As Boolean
        Dim result As Boolean = False
        Using DAs As New DescriptionAssignmentGroupManager(pDescriptionID)
            result = DAs.Item(DAs.Count - 1).ProjectStatusID = aDescriptionID
        End Using
        Return result
    End Function

    ''' <summary>
    ''' An officeId of -1, the default, resolves the company from the current contact in
    ''' RegistrySettings. Any other value is used directly as the MyCompany.Cache key.
    ''' </summary>
    Public Function GetMainDocManagementFolder(Optional ByVal officeId As Integer = -1) As String
        Dim result As String = ""
        If officeId = -1 Then
            result = MyCompany.Cache(GetContactCompanyID(RegistrySettings.CurrentContactID)).MyCompany.DocumentManageFoldersPath
        Else
            result = MyCompany.Cache(officeId).MyCompany.DocumentManageFoldersPath
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads the mapping entry for the current employee, item type and item, passing ItemType as
    ''' its integer value. Returns an empty string when nothing is stored.
    ''' </summary>
    Public Function GetEntryID(ByVal ItemType As olMappingsItemType, ByVal ItemID As Integer) As String
        Dim EmployeeID As Integer = GetEmployeeID()

        Return nz(DLookup("EntryID", "OLMappings", "EmployeeID = @p0 AND ItemType = @p1 AND ItemID = @P2", New SqlClient.SqlParameter("@p0", EmployeeID),
                             New SqlClient.SqlParameter("@p1", CInt(ItemType)),
                             New SqlClient.SqlParameter("@p2", ItemID)), "")
    End Function
#Region "Custom Labels and TypeDescs"
    ''' <summary>
    ''' Maps a label key to the matching caption column. Only the first row is ever examined,
    ''' because every branch of the Select returns. An unknown key gives "", and an empty table
    ''' gives String.Empty.
    ''' </summary>
    Public Function GetClientServiceName(ByVal ClientService As String) As String
        Dim _result As String = ""

        Dim test = (From x In db.tblMyCompanyInfos
                      Select x.fldUD1Caption, x.fldUD2Caption, x.fldUD3Caption, x.fldUD4Caption,
                            x.fldUD5Caption, x.fldUD6Caption, x.fldUD7Caption, x.fldUD8Caption,
                            x.fldUDAccountingCaption, x.fldUDEstimateCaption, x.fldUDMarketingCaption,
                            x.fldUDOrganizerCaption, x.fldUDPayrollCaption, x.fldUDPersonalCaption,
                            x.fldUDSalesCaption, x.fldUDTaxCaption)

        For Each t In test
            Dim x As String
            x = ClientService
            Select Case x
                Case Is = "AccountingLabel"
                    Return t.fldUDAccountingCaption

                Case Is = "MarketingLabel"
                    Return t.fldUDMarketingCaption

                Case Is = "EstimateLabel"
                    Return t.fldUDEstimateCaption

                Case Is = "OrganizerLabel"
                    Return t.fldUDOrganizerCaption

                Case Is = "PayrollLabel"
                    Return t.fldUDPayrollCaption

                Case Is = "PersonalLabel"
                    Return t.fldUDPersonalCaption

                Case Is = "SalesTaxReturnLabel"
                    Return t.fldUDSalesCaption

                Case Is = "TaxLabel"
                    Return t.fldUDTaxCaption

                Case Is = "UD1Label"
                    Return t.fldUD1Caption

                Case Is = "UD2Label"
                    Return t.fldUD2Caption

                Case Is = "UD3Label"
                    Return t.fldUD3Caption

                Case Is = "UD4Label"
                    Return t.fldUD4Caption

                Case Is = "UD5Label"
                    Return t.fldUD5Caption

                Case Is = "UD6Label"
                    Return t.fldUD6Caption

                Case Is = "UD7Label"
                    Return t.fldUD7Caption

                Case Is = "UD8Label"
                    Return t.fldUD8Caption

                Case Else
                    Return ""

            End Select
        Next

        Return String.Empty

    End Function

    ''' <summary>
    ''' The column name is built from the number, so 3 reads fldCustom3Label from the company row of
    ''' the current employee. Null becomes an empty string.
    ''' </summary>
    Public Function GetCustomFieldName(ByVal CustomFieldNumber As Integer) As String
        Return nz(DLookup(String.Format("fldCustom{0}Label", CustomFieldNumber), "tblMyCompanyInfo", "fldCompanyID = @p0", New SqlClient.SqlParameter("@p0", GetEmployeeCompanyID(GetEmployeeID))), "")
    End Function

    Public Function GetContactTypeDesc(ByVal ContactTypeID As Integer) As String
        Return nz(DLookup("fldContactType", "valtblContactTypes", "fldContactTypeID = @p0", New SqlClient.SqlParameter("@p0", ContactTypeID)), "")
    End Function

    Public Function GetEntityTypeDesc(ByVal EntityTypeID As Integer) As String
        Return nz(DLookup("fldEntityTypeDesc", "valtblEntityTypes", "fldEntityTypeID = @p0", New SqlClient.SqlParameter("@p0", EntityTypeID)), "")
    End Function

    ''' <summary>
    ''' Known aliases such as "Corp" or "1120" map to a fixed query that matches several lowercase
    ''' spellings, so any alias finds the same row. Anything else is matched exactly, with single
    ''' quotes doubled before the text is placed in the SQL.
    ''' </summary>
    Public Function GetEntityTypeID(ByVal EntityDesc As String) As Integer
        Dim strEntityQuery As String = ""

        Select Case EntityDesc
            Case "Corporation", "Corp", "1120"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('corp', 'corporation','1120')"
            Case "Estate", "706"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('estate', '706')"
            Case "Gift", "709"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('gift', '709')"
            Case "Exempt Org", "Exempt", "Exempt Organization"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('exempt organization', 'exempt', 'exempt org', '990') "
            Case "Fiduciary", "1041"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('fiduciary', '1041')"
            Case "Individuals", "Individual", "1040"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) = 'individual' OR fldEntityType LIKE '%1040%'"
            Case "Partnership", "1065"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('partnership', '1065')"
            Case "S-Corporation", "SCorp", "1120S", "S-Corp"
                strEntityQuery = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE lower(fldEntityTypeDesc) IN ('s-corp', 'scorp', '1120s', 's-corporation')"
            Case Else
                strEntityQuery = String.Format("SELECT fldEntityTypeID FROM valtblEntityTypes WHERE fldEntityTypeDesc = '{0}'", Replace(EntityDesc, "'", "''"))
        End Select

        Return RunScalar(strEntityQuery)
    End Function

    Public Function GetProfessionDesc(ByVal ProfessionID As Integer) As String
        Return nz(DLookup("fldProfession", "valtblProfessions", "fldProfessionID = @p0", New SqlClient.SqlParameter("@p0", ProfessionID)), "")
    End Function

    Public Function GetProductLineDesc(ByVal ProductLineID As Integer) As String
        Return nz(DLookup("fldProductLine", "valtblProductLines", "fldProductLineID = @p0", New SqlClient.SqlParameter("@p0", ProductLineID)), "")
    End Function

#End Region

    Public Function GetStateName(ByVal StateID As Integer) As String
        Return DataStoreRepository.GetStateName(StateID)
    End Function

    ''' <summary>
    ''' Uses the current employee's company settings.
    ''' </summary>
    Public Function GetPayPeriod(ByVal dt As Date) As Date
        Return GetPayPeriod(dt, GetEmployeeID)
    End Function

    ''' <summary>
    ''' Returns the end date of the pay period containing dt, using the settings of the employee's
    ''' company. PayPeriodID picks the scheme, and PayRollEndDate anchors the biweekly and monthly
    ''' cycles.
    ''' </summary>
    Public Function GetPayPeriod(ByVal dt As Date, ByVal EmployeeID As Integer) As Date
        Dim dtend As Date
        Dim dta As Date

        Dim i As Integer
        Dim h As Integer
        Dim CompanyID As Integer = GetEmployeeCompanyID(EmployeeID)
        With MyCompany.Cache(CompanyID).MyCompany
            i = .PayPeriodID
            h = .PeriodEndingWeekDay
            ' Shifts the stored weekday onto the same scale as dw below, Monday 1 through Sunday
            ' 7. A stored 1 becomes 7 and a stored 6 becomes 5.
            If h = 1 Then
                h = 7
            Else
                h = h - 1
            End If
            Dim dtst As Date = .PayRollEndDate
            Dim dw As Integer = dt.DayOfWeek
            If dw = 0 Then
                dw = 7
            End If
            ' Moves dt forward to the next period-ending weekday, or keeps it if it already is
            ' one. Example with h = 5: a day with dw 3 gains 2 days; a day with dw 6 gains 5 + 7 -
            ' 6 = 6 days.
            If dw = h Then
                dta = dt
            Else
                If dw > h Then 'increment the day
                    dta = dt.AddDays(h + 7 - dw)
                Else
                    dta = dt.AddDays(h - dw)
                End If
            End If
            'check to see if the type is 2 weeks (i = 2)
            Select Case i
                Case 1
                    'it's weekly, so we don't need to do anything
                    dtend = dta
                Case 2
                    'it's biweekly, so figure out if the weeks are off
                    Dim dtdf As Integer = Math.Abs((dta.Subtract(dtst).TotalDays / 7) Mod 2)
                    ' dtdf is the number of weeks between dta and the anchor, modulo 2. At 14 days
                    ' apart it is 0 and dta is kept. At 21 days apart it is 1 and the end moves a
                    ' week later, so periods stay in step with PayRollEndDate.
                    If dtdf = 1 Then
                        dtend = dta.AddDays(7)
                    Else
                        dtend = dta
                    End If
                ' dd counts the calendar months from the anchor to dta, and both branches move the
                ' anchor by dd months, keeping its day; AddMonths clamps to the month's last day
                ' when needed. Example: with an anchor on the 15th and dta three months later, the
                ' result is the 15th of dta's month.
                Case 3
                    'it's monthly, so first figure out the day and then the month
                    Dim dd As Integer = (dta.Year - dtst.Year) * 12 + dta.Month - dtst.Month
                    If dtst.Day > dt.Day Then
                        dtend = dtst.AddMonths(dd)
                    Else
                        'if not we should keep the month
                        dtend = dtst.AddMonths(dd)
                    End If
                ' Semi-monthly periods begin on days Period1stBegin and Period2ndBegin of each
                ' month.
                Case 4
                    Dim d1stb As Integer = .Period1stBegin
                    Dim d2stb As Integer = .Period2ndBegin
                    ' dtnm and dtcm are built before the branch, so Period1stBegin must be a valid
                    ' day in both this month and next month, or the Date constructor throws.
                    Dim dtnm As New Date(dt.AddMonths(1).Year, dt.AddMonths(1).Month, d1stb)
                    Dim dtcm As New Date(dt.Year, dt.Month, d1stb)
                    ' Example with begins 1 and 16: day 10 ends on day 15 (10 + 16 - 10 - 1). Day
                    ' 20 ends the day before the 1st of next month, which is the last day of this
                    ' month. With begins 5 and 20, day 3 ends on day 4 of this month.
                    If dt.Day >= d1stb And dt.Day < d2stb Then
                        dtend = dt.AddDays(d2stb - dt.Day - 1)
                    ElseIf dt.Day >= d1stb Then
                        dtend = dtnm.AddDays(-1)
                    Else
                        dtend = dtcm.AddDays(-1)
                    End If
                ' An unknown PayPeriodID yields the current date and time rather than a period
                ' end.
                Case Else
                    dtend = Date.Now()

            End Select
        End With
        Return dtend
    End Function

    Public Function GetEmployeeCompanyID(ByVal EmployeeID As Integer) As Integer
        Return DataStoreRepository.GetEmployeeCompanyID(EmployeeID)
    End Function

    ''' <summary>
    ''' Returns 0 for an employee flagged as super admin or super user. The flags are checked in
    ''' that order, and the second lookup is skipped when the first is set. Otherwise it returns the
    ''' employee's company ID, or 0 when that is null.
    ''' </summary>
    Public Function GetCompanyIDOrSuperUser(ByVal EmployeeID As Integer) As Integer
        Dim SuperUser As Boolean = CBool(nz(DLookup("fldSuperAdmin", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), False))
        If Not SuperUser Then
            SuperUser = CBool(nz(DLookup("fldSuperUser", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), False))
        End If
        Dim companyid As Integer = 0
        If SuperUser Then
            companyid = 0
        Else
            companyid = CInt(nz(DLookup("fldCompanyID", "tblEmployees", "fldEmployeeID = @p0", New SqlClient.SqlParameter("@p0", EmployeeID)), 0))
        End If
        Return companyid
    End Function


    ''' <summary>
    ''' A null fldContactID makes the comparison Nothing, which If turns into False, so only rows
    ''' for ContactID are wrapped as AltContact objects.
    ''' </summary>
    Public Function GetAltContacts(ByVal ContactID As Integer) As List(Of AltContact)

        Dim Result As New List(Of AltContact)
        Dim itm = From x In db.tblAltContacts
                  Where If(x.fldContactID = ContactID, False)
                  Order By x.fldContactID

        For Each i In itm
            Result.Add(New AltContact(i))
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Returns at once. The lookup runs on a thread-pool task and appends to cnm.AltContacts when
    ''' done, so a caller reading the list right after the call may find it not yet filled.
    ''' </summary>
    Public Sub GetAltContacts(ByVal cnm As ContactName)
        System.Threading.Tasks.Task.Factory.Start(
            Sub()
                Dim result = GetAltContacts(cnm.ContactID)
                cnm.AltContacts.AddRange(result)
            End Sub)
    End Sub
End Module
