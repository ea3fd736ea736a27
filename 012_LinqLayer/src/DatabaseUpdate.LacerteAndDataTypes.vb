' Runs one-off repairs and migrations against the application database, either as raw SQL through
' RunSQL or over a dedicated SqlClient connection. The work covers deduplicating tax regions,
' changing column types, and copying legacy employee reviews into the manager-based store. It also
' seeds file-location records for the tax-software integrations. SetLacerteFilePath relies on
' GetLacerteYear and RegistrySettings for its values, and IsValidLacerteEntity and
' GetLacerteEntityFolder map entity-type names. Several routines guard themselves so a rerun
' changes nothing, but UpdateProFileLocationTable and UpdateInvoiceAndPaymentIDs act
' unconditionally every time they are called.
Imports System.Runtime.CompilerServices
Imports PortalServiceModel
Imports LinqLayer.OTCommon.Utility
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports System.Data.Linq
Imports System.Linq.Expressions
Imports LinqLayer.OTCommon

Partial Public Class DatabaseUpdate
    Implements IDisposable

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Public Sub CorrectBadTaxRegionData()
        ' The temp table keeps one row per distinct description and tax combination, holding the
        ' lowest ID of each group. Truncating and reseeding then renumbers every region from 1, so
        ' old IDs are lost. That is why both updates at the end re-point company and contact
        ' region IDs by matching the primary sales tax percentage. The UNION also adds a region,
        ' described by the percentage as text, for each percentage used in company info or
        ' contacts but absent from the regions. UNION drops duplicate rows, so a shared percentage
        ' yields one region. Rows with no matching region get NULL through the left joins.
        RunSQL(<![CDATA[
select min(fldRegionID) as fldRegionID, fldRegionDesc, fldPrimarySalesTax, fldUseSecondaryTax, fldSecondarySalesTax 
into #TempTable
from valtblTaxRegions
group by fldRegionDesc, fldPrimarySalesTax, fldUseSecondaryTax, fldSecondarySalesTax 
truncate table valtblTaxRegions
DBCC CHECKIDENT(valtblTaxRegions, RESEED, 1)
insert into valtblTaxRegions ( fldRegionDesc, fldPrimarySalesTax, fldUseSecondaryTax, fldSecondarySalesTax )
select fldRegionDesc, fldPrimarySalesTax, fldUseSecondaryTax, fldSecondarySalesTax
from(    
	select fldRegionDesc, fldPrimarySalesTax, isnull(fldUseSecondaryTax, 0) as fldUseSecondaryTax, isnull(fldSecondarySalesTax, 0) as fldSecondarySalesTax from #TempTable    
	union select cast( isnull( fldSalesTaxPercentage, 0 ) as nvarchar ), isnull( fldSalesTaxPercentage, 0 ) as fldSalesTaxPercentage, 0, 0 from tblMyCompanyInfo where isnull(fldSalesTaxPercentage, 0) not in (select fldPrimarySalesTax from #TempTable)    
	union select cast( isnull( fldSalesTaxPercentage, 0 ) as nvarchar ), isnull( fldSalesTaxPercentage, 0 ), 0, 0 from tblContacts where isnull(fldSalesTaxPercentage, 0) not in (select isnull(fldSalesTaxPercentage, 0) from tblMyCompanyInfo group by isnull(fldSalesTaxPercentage, 0)) and isnull(fldSalesTaxPercentage, 0) not in (select fldPrimarySalesTax from #TempTable)
) x
drop table #TempTable 

update mc2 set mc2.DefaultTaxRegionID = fldRegionID 
from tblMyCompanyInfo2 mc2 
left join tblMyCompanyInfo mc on mc.fldCompanyID = mc2.fldCompanyID
left join valtblTaxRegions on fldPrimarySalesTax = isnull( mc.fldSalesTaxPercentage, 0 )

update ci set ci.TaxRegionID = fldRegionID
from ContactInformation ci 
left join tblContacts on fldContactID = ContactID
left join valtblTaxRegions on fldPrimarySalesTax = isnull( fldSalesTaxPercentage, 0 )
]]>.Value)

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Public Sub IncreaseFEINdatatype()
        ' The ALTER leaves values that fit unchanged, so rerunning it only re-applies the same
        ' width.
        RunSQL("alter table tblcontacts alter column fldFEIN nvarchar(60)")

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixLacerteRelationshipNumberDataType()
        ' An int column reports max_length 4 in sys.columns, so a column already converted skips
        ' the whole block. If no column of that name exists, nz supplies 2, which differs from 4,
        ' so the block still runs. The lookup filters only on column name, not on table.
        If nz(DLookup("max_length", "sys.columns", "name = 'LacerteRelationshipNumber'"), 2) <> 4 Then
            ' This batch sets the session options before the index is dropped and recreated below.
            ' The connection stays open for every later command, so these settings carry over to
            ' them.
            Dim CommandText As String = "BEGIN TRANSACTION updatesettings; SET QUOTED_IDENTIFIER ON; SET ARITHABORT ON; SET NUMERIC_ROUNDABORT OFF; SET CONCAT_NULL_YIELDS_NULL ON; SET ANSI_NULLS ON; SET ANSI_PADDING ON; SET ANSI_WARNINGS ON; COMMIT TRANSACTION update_settings;"
            ' The values are copied out before the column change and written back afterwards by
            ' fldAltContactID. #LacerteTemp is a session temp table, so it exists only because all
            ' eight commands share this one connection.
            Dim CommandText2 As String = "SELECT fldAltContactID, LacerteRelationshipNumber INTO #LacerteTemp FROM tblAltContacts;"
            ' The index must be dropped before the column can be altered. It is recreated under
            ' the same name by CommandText5.
            Dim CommandText3 As String = "BEGIN TRANSACTION recreateindex; DROP INDEX LacerteRelationshipNumber ON dbo.tblAltContacts;"
            Dim CommandText4 As String = "ALTER TABLE tblAltContacts ALTER COLUMN LacerteRelationshipNumber int;"
            Dim CommandText5 As String = "CREATE NONCLUSTERED INDEX LacerteRelationshipNumber ON dbo.tblAltContacts ( LacerteRelationshipNumber ) WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            Dim CommandText6 As String = "UPDATE c SET c.LacerteRelationshipNumber = t.LacerteRelationshipNumber FROM tblAltContacts c INNER JOIN #LacerteTemp t ON c.fldAltContactID = t.fldAltContactID;"
            Dim CommandText7 As String = "DROP TABLE #LacerteTemp;"
            ' @@ERROR reflects only the statement just before it, the DROP TABLE in CommandText7.
            ' Whether the named transaction commits or rolls back therefore depends on that
            ' statement alone.
            Dim CommandText8 As String = "IF @@ERROR = 0 COMMIT TRANSACTION recreateindex; ELSE ROLLBACK TRANSACTION recreateindex; "
            Using cn As New System.Data.SqlClient.SqlConnection(GetNonMarsSqlConnectionString(120))
                cn.Open()
                Dim cm As System.Data.SqlClient.SqlCommand = cn.CreateCommand
                cm.CommandText = CommandText
                cm.CommandType = CommandType.Text
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText2
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText3
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText4
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText5
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText6
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText7
                cm.ExecuteNonQuery()

                cm.CommandText = CommandText8
                cm.ExecuteNonQuery()

            End Using
        End If


    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixLastProjectHoursDataType()
        RunSQL("ALTER TABLE tblProject ALTER COLUMN fldLastYearHours float")


    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub EncryptEmployeeReviews()
        Dim PelriNorDC As PelriNorDataContext = New PelriNorDataContext(GetSQLConnectionString(120))

        Dim EmployeeReviewDC As Global.System.Data.Linq.Table(Of tblEmployeeReview) = PelriNorDC.tblEmployeeReviews

        ' The total is read once up front so DisplayProgress can show the current index against a
        ' fixed count.
        Dim ReviewCount As Integer = EmployeeReviewDC.Count
        Dim currentIndex As Integer = 0

        Dim EmployeeReviewManager As New EmployeeReviewManager

        For Each Review In EmployeeReviewDC
            currentIndex += 1
            DisplayProgress("Encrypting Data", ReviewCount, currentIndex, True, True)

            Dim NewREview As New EmployeeReview
            ' These three fields are nullable in the source row. Calling .Value throws
            ' InvalidOperationException when a row holds null, which stops the whole loop before
            ' Save is reached.
            NewREview.EmployeeReviewEmpID = Review.fldEmployeeReviewEmpID.Value
            NewREview.EmployeeReviewerID = Review.fldEmployeeReviewerID.Value
            NewREview.EmployeeReviewDate = Review.fldEmployeeReviewDate.Value
            NewREview.EmployeeReviewNote = Review.fldEmployeeReviewNote
            NewREview.EmployeeReviewGrade = Review.fldEmployeeReviewGrade
            NewREview.EmployeeReviewPeriod = Review.fldEmployeeReviewPeriod
            NewREview.EmployeeReviewPerformance = Review.fldEmployeeReviewPerformance
            NewREview.EmployeeReviewProductivity = Review.fldEmployeeReviewProductivity
            NewREview.EmployeeReviewOrganization = Review.fldEmployeeReviewOrganization
            NewREview.EmployeeReviewSkills = Review.fldEmployeeReviewSkills
            NewREview.EmployeeReviewOther = Review.fldEmployeeReviewOther

            NewREview.PerformanceRatingID = Review.PerformanceRatingID
            NewREview.ProductivityRatingID = Review.ProductivityRatingID
            NewREview.OrganizationRatingID = Review.OrganizationRatingID
            NewREview.SkillsRatingID = Review.SkillsRatingID
            NewREview.ConclusionRatingID = Review.ConclusionRatingID


            ' Reviews only accumulate in the manager here and are written together by the single
            ' Save call after the loop.
            EmployeeReviewManager.Add(NewREview)
        Next
        EmployeeReviewManager.Save()

        ' Before Truncating the tblEmployeeReview Table, test that all the records were encrypted then Truncate the table
        If DCount("fldEmployeeReviewID", "tblEmployeeReview", "") = DCount("ReviewID", "EmployeeReviewData", "") Then
            RunSQL("truncate table tblEmployeeReview")
        Else
            ' When DisableUI is set the mismatch is silent, and the legacy table is neither
            ' truncated nor reported.
            If Not DisableUI Then MsgBox("There seems to have been an error with a Database Encryption, Please notify PelriNor Support: 555-010-0199", vbCritical)
        End If

        HideProgress()

    End Sub


    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub UpdateInvoiceAndPaymentIDs()
        ' Every row is overwritten with its current contact ID, so running this again resets any
        ' Original values that were changed since.
        RunSQL("update tblInvoice set OriginalInvoiceContactID = fldInvoiceContactID")

        RunSQL("update tblPayment set OriginalPaymentContactID = fldPaymentContactID")


    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub SetLacerteFilePath()

        ' Set the LacerteYear on tblMyCompany2
        Dim EntityTypeCollection As EntityTypeManager = New EntityTypeManager

        Dim LacerteFilePathCollection As LacerteFilePathManager = New LacerteFilePathManager(0)

        ' Seeding only happens when no existing path lists any entity IDs. Once entries are tagged
        ' with entities, later runs leave the table alone.
        If LacerteFilePathCollection.Where(Function(x) x.lstEntityIDs.Count > 0).Count <= 0 Then
            Dim EntityList As New List(Of String)
            EntityList.Add("Corporation")
            EntityList.Add("Estate")
            EntityList.Add("Exempt Organization")
            EntityList.Add("Fiduciary")
            EntityList.Add("Gift")
            EntityList.Add("Individual")
            EntityList.Add("Partnership")
            EntityList.Add("S-Corporation")

            Dim basePath As String = ""

            If LacerteFilePathCollection.Count > 0 Then
                ' The base path is the first entry's location with its last six characters
                ' removed. For example, "C:\Tax\idata" has length 12, and Left(…, 6) gives
                ' "C:\Tax".
                basePath = Left(LacerteFilePathCollection(0).FileLocation, LacerteFilePathCollection(0).FileLocation.Length - 6)
                For i = 0 To LacerteFilePathCollection.Count - 1
                    ' Index 0 is deleted once for each original entry. This removes every item as
                    ' long as each Delete shrinks the collection by one.
                    LacerteFilePathCollection.Delete(LacerteFilePathCollection(0))
                Next
            End If


            ' The loop runs eight times, once for each name in EntityList, so the range must match
            ' that list's count.
            For i = 0 To 7
                Dim NewPath As LacerteFilePath = LacerteFilePathCollection.AddNew
                NewPath.CompanyID = 0
                If basePath > "" Then
                    NewPath.FileLocation = basePath
                Else
                    NewPath.FileLocation = RegistrySettings.LacerteFolder
                End If
                ' Syncing is switched on only for a non-empty location. If both basePath and the
                ' registry folder are empty, the new row is saved with syncing off.
                NewPath.SyncToLacerte = NewPath.FileLocation > ""
                NewPath.LacerteTaxType = EntityList(i)
                NewPath.EntityIDs = GetEntityTypeID(EntityList(i))
                LacerteFilePathCollection.Save(NewPath)
            Next

            Using MyCompany As New MyCompany(0)
                MyCompany.MyCompany2.LacerteYear = GetLacerteYear()
                MyCompany.MyCompany2.SyncToLacerte = RegistrySettings.LacerteFolder > ""
                MyCompany.Save()
            End Using
        End If


    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Function IsValidLacerteEntity(entityType As String) As Boolean
        Select Case entityType
            ' The accepted values are the full entity names, short forms, and form numbers.
            ' Anything else, including an empty string, returns False.
            Case "Corporation", "Corp", "1120", "Estate", "706", "Gift", "709", "Exempt Org", "Exempt", "Exempt Organization", "Fiduciary", "1041", "Individuals", "Individual", "1040", "Partnership", "1065", "S-Corporation", "SCorp", "1120S", "S-Corp"
                Return True
            Case Else
                Return False

        End Select
    End Function

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Function GetLacerteYear() As Integer
        Dim retVal As Integer = 0
        Select Case RegistrySettings.LacerteYear
            Case "" ' There is no data or no period prior to the 20 century for Lacerte
            Case Else
                ' The first two characters of the registry value become the last two digits of a
                ' 2000s year. For example, "15" gives "2015", which converts to 2015. A value
                ' whose first two characters are not digits makes Convert.ToInt32 throw
                ' FormatException.
                retVal = Convert.ToInt32("20" & Left(RegistrySettings.LacerteYear, 2))
        End Select

        Return retVal

    End Function


    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Function GetLacerteEntityFolder(entityType As String) As String
        ' Only the eight exact names used in SetLacerteFilePath are mapped. Any other input, such
        ' as "Corp", falls through and the function returns Nothing.
        Select Case entityType
            Case "Corporation"
                Return "cdata"
            Case "Estate"
                Return "tdata"
            Case "Exempt Organization"
                Return "rdata"
            Case "Fiduciary"
                Return "fdata"
            Case "Gift"
                Return "ndata"
            Case "Individual"
                Return "idata"
            Case "Partnership"
                Return "pdata"
            Case "S-Corporation"
                Return "sdata"
        End Select
    End Function


    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixMyCompanyInfoInvalidValues()
        RunSQL("update tblMyCompanyInfo set fldInvoiceFontType = 'Times New Roman' where fldInvoiceFontType = ''")
        RunSQL("update tblMyCompanyInfo set fldInvoiceFontSize = 12 where fldInvoiceFontSize = 0")
        RunSQL("update tblMyCompanyInfo set fldInvoiceBalanceIntervalSwitch = 1 where fldInvoiceBalanceIntervalSwitch = 0")
        RunSQL("update tblMyCompanyInfo set fldInvoiceDefaultLevelofDetail = 1 where fldInvoiceDefaultLevelofDetail = 0")
        RunSQL("update tblMyCompanyInfo set fldInvoiceDefaultTypeNew = 1 where fldInvoiceDefaultTypeNew = 0")
        ' CAST to varbinary with no length keeps just the first 30 bytes of the stored image. The
        ' literal is 30 bytes long, so only images whose leading bytes equal it are cleared.
        RunSQL("update tblMyCompanyInfo set fldLetterHeadGraphic = null where cast(fldLetterHeadGraphic as varbinary) = 0x89504E470D0A1A0A0000000D49484452000000010000000108060000001F")

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub CreateSQLRegexFunctions()
        ' The script is split at every uppercase "GO", and each piece runs as a separate RunSQL
        ' call. RemoveEmptyEntries drops the empty pieces that appear when "GO" sits at either end
        ' of the script.
        Dim arrScripts() As String = GetSQLScript("CreateRegexFunctions").Replace("GO", "~").Split("~".ToArray, StringSplitOptions.RemoveEmptyEntries)

        For i = 0 To arrScripts.Length - 1
            RunSQL(arrScripts(i))
        Next

    End Sub

    Private Sub UpdateFlatRateInvoiceCode()
        ' Matching both the ID and the old text means a row that was already renamed or customised
        ' is left untouched.
        RunSQL("update valTblInvoiceCode set fldInvoiceCode = 'Flat Rate Recurring' where fldInvoiceCodeID = 5 and fldInvoiceCode = 'Flat Rate'")

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub CreateEstateGiftEntities()
        Dim cn As New System.Data.SqlClient.SqlConnection(GetSQLConnectionString(120))
        Dim cm As New System.Data.SqlClient.SqlCommand
        cn.Open()
        cm.Connection = cn
        cm.CommandType = CommandType.Text
        cm.CommandText = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE fldEntityType = 'Gift'"
        ' ExecuteScalar returns Nothing when no row matches, and CInt(Nothing) is 0, so a missing
        ' entity type triggers the insert.
        If CInt(cm.ExecuteScalar) = 0 Then
            cm.CommandText = "INSERT INTO valTblEntityTypes(fldEntityType, fldEntityTypeNumber, fldCurrent) VALUES ('Gift',1,0)"
            cm.ExecuteNonQuery()
        End If
        cm.CommandText = "SELECT fldEntityTypeID FROM valTblEntityTypes WHERE fldEntityType = 'Estate'"
        If CInt(cm.ExecuteScalar) = 0 Then
            cm.CommandText = "INSERT INTO valTblEntityTypes(fldEntityType, fldEntityTypeNumber, fldCurrent) VALUES ('Estate',1,0)"
            cm.ExecuteNonQuery()
        End If
        cn.Close()
        ' The connection is closed and disposed only when no query throws, because nothing wraps
        ' it in Using or Try.
        cn.Dispose()

    End Sub


    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixBadHolidays()
        ' Holidays with no name are deleted outright rather than given a default.
        RunSQL("delete from valTblHolidays where fldHolidayName is null")

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixPrivateStaffIDDataType()
        RunSQL("ALTER TABLE valTblScheduleColor ALTER COLUMN PrivateStaffID NVARCHAR(MAX)")

    End Sub


    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub FixWorkCodesCurrentNullIssue()
        ' Work codes whose fldCurrent is null are treated as current and set to 1.
        RunSQL("update valTblWorkCodes set fldCurrent = 1 where fldCurrent is null")

    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)>
    Private Sub UpdatePermanentNotes()
        Using MyCompany As New MyCompany(OTMy.MyNamespace.CompanyID)
            ' Notes are changed only when the company setting MakeNotesPermanent is on, and then
            ' only for event types whose PermanentNote flag is set.
            If MyCompany IsNot Nothing AndAlso MyCompany.MyCompany2.MakeNotesPermanent Then
                Using EventTypeCollection As EventTypeManager = New EventTypeManager(True)
                    If EventTypeCollection IsNot Nothing AndAlso EventTypeCollection.Count > 0 Then
                        For Each evtType As EventType In EventTypeCollection
                            If evtType.PermanentNote Then
                                ' One UPDATE runs per flagged event type, with the ID concatenated
                                ' into the SQL text. Notes of other event types keep their current
                                ' IsPermanent value.
                                RunSQL("UPDATE tblNotes SET IsPermanent = 'true' WHERE EventTypeID = " & evtType.EventTypeID)
                            End If
                        Next
                    End If
                End Using
            End If
        End Using
    End Sub


    Private Sub UpdateProFileLocationTable()
        Using MyCompany As New MyCompany(OTMy.MyNamespace.CompanyID)
            Dim ProFileFilePathManager As ProFileFilePathManager = New ProFileFilePathManager(OTMy.MyNamespace.CompanyID)
            ' Each pass adds and saves one record, so a run always creates four records (T1, T2,
            ' T3 and FX) without checking for existing ones. Calling this twice creates
            ' duplicates.
            For i = 0 To 3
                Dim fileLocationData As ProFileFilePath = ProFileFilePathManager.AddNew
                fileLocationData.CompanyID = OTMy.MyNamespace.CompanyID
                fileLocationData.SyncToProFile = True

                Select Case i
                    Case 0
                        ' The entity ID is looked up by type name and becomes an empty string when
                        ' valTblEntityTypes has no such row.
                        fileLocationData.EntityIDs = nz(DLookup("fldEntityTypeID", "valTblEntityTypes", "fldEntityType = 'Individual'"), "")
                        ' A stored directory may carry a year prefix with a dash at index 5. For
                        ' example, "2019 - C:\Pro" splits into Year 2019 and FileLocation
                        ' "C:\Pro". Without that pattern the whole string becomes the location and
                        ' Year is left unset. The same split is repeated for T2, T3 and Other
                        ' below.
                        If Len(MyCompany.MyCompany2.ProFileDefaultDirectory) >= 7 AndAlso MyCompany.MyCompany2.ProFileDefaultDirectory.Substring(5, 1) = "-" Then
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectory.Substring(7)
                            fileLocationData.Year = CInt(MyCompany.MyCompany2.ProFileDefaultDirectory.Substring(0, 4))
                        Else
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectory
                        End If
                        fileLocationData.ProFileTaxType = "T1"

                    Case 1
                        fileLocationData.EntityIDs = nz(DLookup("fldEntityTypeID", "valTblEntityTypes", "fldEntityType = 'Corporation'"), "")
                        If Len(MyCompany.MyCompany2.ProFileDefaultDirectoryT2) >= 7 AndAlso MyCompany.MyCompany2.ProFileDefaultDirectoryT2.Substring(5, 1) = "-" Then
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryT2.Substring(7)
                            fileLocationData.Year = CInt(MyCompany.MyCompany2.ProFileDefaultDirectoryT2.Substring(0, 4))
                        Else
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryT2
                        End If
                        fileLocationData.ProFileTaxType = "T2"

                    Case 2
                        fileLocationData.EntityIDs = nz(DLookup("fldEntityTypeID", "valTblEntityTypes", "fldEntityType = 'Trust'"), "")
                        If Len(MyCompany.MyCompany2.ProFileDefaultDirectoryT3) >= 7 AndAlso MyCompany.MyCompany2.ProFileDefaultDirectoryT3.Substring(5, 1) = "-" Then
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryT3.Substring(7)
                            fileLocationData.Year = CInt(MyCompany.MyCompany2.ProFileDefaultDirectoryT3.Substring(0, 4))
                        Else
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryT3
                        End If
                        fileLocationData.ProFileTaxType = "T3"

                    Case 3
                        ' The catch-all FX record is tied to no entity type.
                        fileLocationData.EntityIDs = ""
                        If Len(MyCompany.MyCompany2.ProFileDefaultDirectoryOther) >= 7 AndAlso MyCompany.MyCompany2.ProFileDefaultDirectoryOther.Substring(5, 1) = "-" Then
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryOther.Substring(7)
                            fileLocationData.Year = CInt(MyCompany.MyCompany2.ProFileDefaultDirectoryOther.Substring(0, 4))
                        Else
                            fileLocationData.FileLocation = MyCompany.MyCompany2.ProFileDefaultDirectoryOther
                        End If
                        fileLocationData.ProFileTaxType = "FX"
                End Select
                ProFileFilePathManager.Save(fileLocationData)
            Next
        End Using
    End Sub

    Private Sub SetProfileIncludeInvoices()
        ' The flag is set on every company row, with no WHERE clause.
        RunSQL("UPDATE tblmycompanyinfo2 SET ProfileIncludeInvoices = 1")
    End Sub

End Class
