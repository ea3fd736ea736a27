' Holds one-off data repair routines for DatabaseUpdate, each public Sub tagged with the
' CustomFunction attribute. Some run one SQL UPDATE through RunSQL or ScalarConnection.RunSql.
' Others load records through a manager object, change each record in a loop, then save. They save
' either per item or once after the loop. The merge-field routine renames old tokens in both form
' letter bodies and label contents. The time card routine is the only one that calls another
' member here: it uses GetVersionInstallDate to pick the start of the date window it loads.
Imports PS = PortalServiceModel
Imports otUtilities
Imports System.Linq
Imports System.ServiceModel

Partial Public Class DatabaseUpdate
    Implements IDisposable

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateFormLetterMergeFields()
        ' Form letters are handled first, then label configs, each item saved right after its
        ' edits. Running this again changes nothing: once the old tokens are gone, every Replace
        ' finds no match.
        Dim ftm As New FormLetterManager
        For Each fl As FormLetter In ftm
            With fl
                ' String.Replace is case-sensitive and replaces every occurrence, so a body
                ' holding "<<CurrentMonthAndYear>>" twice has both renamed.
                .Body = .Body.Replace("<<CurrentMonthAndYear>>", "<<CurrentMonthYear>>")

                ' Each old token includes its closing ">>", so these lines can run in any order.
                ' For example, "<<fldInvoiceBalance>>" cannot match inside
                ' "<<fldInvoiceBalanceTotal>>", and "<<fldExtraPhone1>>" leaves
                ' "<<fldExtraPhone1Desc>>" for its own line.
                .Body = .Body.Replace("<<fldAccountNumber>>", "<<AccountNumber>>")
                .Body = .Body.Replace("<<fldAddressLine1>>", "<<AddressLine1>>")
                .Body = .Body.Replace("<<fldAddressLine2>>", "<<AddressLine2>>")
                ' The lower-case "line" spellings need their own lines because Replace is
                ' case-sensitive; both spellings end up as "<<AddressLine1>>" or
                ' "<<AddressLine2>>".
                .Body = .Body.Replace("<<fldAddressline1>>", "<<AddressLine1>>")
                .Body = .Body.Replace("<<fldAddressline2>>", "<<AddressLine2>>")
                .Body = .Body.Replace("<<fldAppointmentYear>>", "<<AppointmentYear>>")
                .Body = .Body.Replace("<<fldCity>>", "<<City>>")
                .Body = .Body.Replace("<<fldClientSince>>", "<<ClientSince>>")
                .Body = .Body.Replace("<<fldCompanyName>>", "<<CompanyName>>")
                ' Not every rename just drops the prefix. fldContactTypeID becomes ContactType,
                ' and fldLocationDesc further down becomes StatusLocation.
                .Body = .Body.Replace("<<fldContactTypeID>>", "<<ContactType>>")
                .Body = .Body.Replace("<<fldCountry>>", "<<Country>>")
                .Body = .Body.Replace("<<fldCustom1>>", "<<Custom1>>")
                .Body = .Body.Replace("<<fldCustom2>>", "<<Custom2>>")
                .Body = .Body.Replace("<<fldCustom3>>", "<<Custom3>>")
                .Body = .Body.Replace("<<fldCustom4>>", "<<Custom4>>")
                .Body = .Body.Replace("<<fldCustom5>>", "<<Custom5>>")
                .Body = .Body.Replace("<<fldCustomerNumber>>", "<<CustomerNumber>>")
                .Body = .Body.Replace("<<fldCustServPhone>>", "<<CustomerServicePhone>>")
                .Body = .Body.Replace("<<fldDOB>>", "<<DOB>>")
                .Body = .Body.Replace("<<fldDOI>>", "<<DOI>>")
                .Body = .Body.Replace("<<fldEDDNumber>>", "<<EDDNumber>>")
                .Body = .Body.Replace("<<fldEmailAddress>>", "<<EmailAddress>>")
                .Body = .Body.Replace("<<fldEntityTypeDesc>>", "<<EntityTypeDesc>>")
                .Body = .Body.Replace("<<fldExtraPhone1>>", "<<ExtraPhone1>>")
                .Body = .Body.Replace("<<fldExtraPhone1Desc>>", "<<ExtraPhone1Desc>>")
                .Body = .Body.Replace("<<fldExtraPhone2>>", "<<ExtraPhone2>>")
                .Body = .Body.Replace("<<fldExtraPhone2Desc>>", "<<ExtraPhone2Desc>>")
                .Body = .Body.Replace("<<fldFaxPhone>>", "<<FaxPhone>>")
                .Body = .Body.Replace("<<fldFEIN>>", "<<FEIN>>")
                .Body = .Body.Replace("<<fldFirstName>>", "<<FirstName>>")
                .Body = .Body.Replace("<<fldFYEnding>>", "<<FYEnding>>")
                .Body = .Body.Replace("<<fldHomePhone>>", "<<HomePhone>>")
                .Body = .Body.Replace("<<fldIndustry>>", "<<Industry>>")
                .Body = .Body.Replace("<<fldIntPhone>>", "<<InternationalPhone>>")
                .Body = .Body.Replace("<<fldInvoiceBalance>>", "<<InvoiceBalance>>")
                .Body = .Body.Replace("<<fldInvoiceBalanceTotal>>", "<<InvoiceBalanceTotal>>")
                .Body = .Body.Replace("<<fldInvoiceDate>>", "<<InvoiceDate>>")
                .Body = .Body.Replace("<<fldInvoiceDaysPastDue>>", "<<InvoiceDaysPastDue>>")
                .Body = .Body.Replace("<<fldInvoiceNumber>>", "<<InvoiceNumber>>")
                .Body = .Body.Replace("<<fldLastName>>", "<<LastName>>")
                .Body = .Body.Replace("<<fldLocationDesc>>", "<<StatusLocation>>")
                .Body = .Body.Replace("<<fldMobilePhone>>", "<<MobilePhone>>")
                .Body = .Body.Replace("<<fldPager>>", "<<Pager>>")
                .Body = .Body.Replace("<<fldPrintAs>>", "<<PrintAs>>")
                .Body = .Body.Replace("<<fldProfession>>", "<<Profession>>")
                .Body = .Body.Replace("<<fldProject1stExtentionDueDate>>", "<<Project1stExtentionDueDate>>")
                .Body = .Body.Replace("<<fldProject2ndExtentionDueDate>>", "<<Project2ndExtentionDueDate>>")
                .Body = .Body.Replace("<<fldProjectDueDate>>", "<<ProjectDueDate>>")
                .Body = .Body.Replace("<<fldProjectEstimate1stQuarterDueDate>>", "<<ProjectEstimate1stQuarterDueDate>>")
                .Body = .Body.Replace("<<fldProjectEstimate2ndQuarterDueDate>>", "<<ProjectEstimate2ndQuarterDueDate>>")
                .Body = .Body.Replace("<<fldProjectEstimate3rdQuarterDueDate>>", "<<ProjectEstimate3rdQuarterDueDate>>")
                .Body = .Body.Replace("<<fldProjectEstimate4thQuarterDueDate>>", "<<ProjectEstimate4thQuarterDueDate>>")
                .Body = .Body.Replace("<<fldProjectStatusDesc>>", "<<StatusDescription>>")
                .Body = .Body.Replace("<<fldProjectYear>>", "<<ProjectYear>>")
                .Body = .Body.Replace("<<fldReferredBy>>", "<<ReferredBy>>")
                .Body = .Body.Replace("<<fldSalutation>>", "<<Salutation>>")
                .Body = .Body.Replace("<<fldScheduleDate>>", "<<AppointmentDate>>")
                .Body = .Body.Replace("<<fldScheduleDuration>>", "<<AppointmentDuration>>")
                .Body = .Body.Replace("<<fldScheduleLongDate>>", "<<AppointmentDateLong>>")
                .Body = .Body.Replace("<<fldScheduleNotes>>", "<<AppointmentNotes>>")
                .Body = .Body.Replace("<<fldScheduleTime>>", "<<AppointmentTime>>")
                .Body = .Body.Replace("<<fldScheduleTypeDesc>>", "<<ScheduleType>>")
                .Body = .Body.Replace("<<fldSocialSecurityNum>>", "<<SocialSecurityNumber>>")
                .Body = .Body.Replace("<<fldStaff>>", "<<Staff>>")
                .Body = .Body.Replace("<<fldStateBoardNumber>>", "<<StateBoardNumber>>")
                .Body = .Body.Replace("<<fldTaxPrepFee>>", "<<TaxPrepFee>>")
                .Body = .Body.Replace("<<fldTaxYear>>", "<<TaxYear>>")
                .Body = .Body.Replace("<<fldTechSupportPhone>>", "<<TechSupportPhone>>")
                .Body = .Body.Replace("<<fldTitle>>", "<<Title>>")
                .Body = .Body.Replace("<<fldWebAddress>>", "<<WebAddress>>")
                .Body = .Body.Replace("<<fldWorkExtension>>", "<<WorkExtension>>")
                .Body = .Body.Replace("<<fldWorkPhone>>", "<<WorkPhone>>")
                .Body = .Body.Replace("<<fldZipCode>>", "<<ZipCode>>")
                ' Same case rule as the address lines: "<<fldZipcode>>" and "<<fldZipCode>>" both
                ' become "<<ZipCode>>".
                .Body = .Body.Replace("<<fldZipcode>>", "<<ZipCode>>")

                ' These tokens never had the fld prefix but are renamed as well.
                .Body = .Body.Replace("<<NextMonthAndYear>>", "<<NextMonthYear>>")
                .Body = .Body.Replace("<<PreviousMonthAndYear>>", "<<PreviousMonthYear>>")
                .Body = .Body.Replace("<<StatusEmp>>", "<<StatusStaff>>")
            End With
            ' Save is called for every letter, whether or not any token was found in its body.
            ftm.Save(fl)
        Next

        Dim lcm As New LabelConfigManager
        For Each lc As LabelConfig In lcm
            With lc
                ' Label content gets the same mapping as form letter bodies. The two lists are
                ' identical, so a token added or changed in one needs the same change in the
                ' other.
                .LabelContent = .LabelContent.Replace("<<CurrentMonthAndYear>>", "<<CurrentMonthYear>>")

                .LabelContent = .LabelContent.Replace("<<fldAccountNumber>>", "<<AccountNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldAddressLine1>>", "<<AddressLine1>>")
                .LabelContent = .LabelContent.Replace("<<fldAddressLine2>>", "<<AddressLine2>>")
                .LabelContent = .LabelContent.Replace("<<fldAddressline1>>", "<<AddressLine1>>")
                .LabelContent = .LabelContent.Replace("<<fldAddressline2>>", "<<AddressLine2>>")
                .LabelContent = .LabelContent.Replace("<<fldAppointmentYear>>", "<<AppointmentYear>>")
                .LabelContent = .LabelContent.Replace("<<fldCity>>", "<<City>>")
                .LabelContent = .LabelContent.Replace("<<fldClientSince>>", "<<ClientSince>>")
                .LabelContent = .LabelContent.Replace("<<fldCompanyName>>", "<<CompanyName>>")
                .LabelContent = .LabelContent.Replace("<<fldContactTypeID>>", "<<ContactType>>")
                .LabelContent = .LabelContent.Replace("<<fldCountry>>", "<<Country>>")
                .LabelContent = .LabelContent.Replace("<<fldCustom1>>", "<<Custom1>>")
                .LabelContent = .LabelContent.Replace("<<fldCustom2>>", "<<Custom2>>")
                .LabelContent = .LabelContent.Replace("<<fldCustom3>>", "<<Custom3>>")
                .LabelContent = .LabelContent.Replace("<<fldCustom4>>", "<<Custom4>>")
                .LabelContent = .LabelContent.Replace("<<fldCustom5>>", "<<Custom5>>")
                .LabelContent = .LabelContent.Replace("<<fldCustomerNumber>>", "<<CustomerNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldCustServPhone>>", "<<CustomerServicePhone>>")
                .LabelContent = .LabelContent.Replace("<<fldDOB>>", "<<DOB>>")
                .LabelContent = .LabelContent.Replace("<<fldDOI>>", "<<DOI>>")
                .LabelContent = .LabelContent.Replace("<<fldEDDNumber>>", "<<EDDNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldEmailAddress>>", "<<EmailAddress>>")
                .LabelContent = .LabelContent.Replace("<<fldEntityTypeDesc>>", "<<EntityTypeDesc>>")
                .LabelContent = .LabelContent.Replace("<<fldExtraPhone1>>", "<<ExtraPhone1>>")
                .LabelContent = .LabelContent.Replace("<<fldExtraPhone1Desc>>", "<<ExtraPhone1Desc>>")
                .LabelContent = .LabelContent.Replace("<<fldExtraPhone2>>", "<<ExtraPhone2>>")
                .LabelContent = .LabelContent.Replace("<<fldExtraPhone2Desc>>", "<<ExtraPhone2Desc>>")
                .LabelContent = .LabelContent.Replace("<<fldFaxPhone>>", "<<FaxPhone>>")
                .LabelContent = .LabelContent.Replace("<<fldFEIN>>", "<<FEIN>>")
                .LabelContent = .LabelContent.Replace("<<fldFirstName>>", "<<FirstName>>")
                .LabelContent = .LabelContent.Replace("<<fldFYEnding>>", "<<FYEnding>>")
                .LabelContent = .LabelContent.Replace("<<fldHomePhone>>", "<<HomePhone>>")
                .LabelContent = .LabelContent.Replace("<<fldIndustry>>", "<<Industry>>")
                .LabelContent = .LabelContent.Replace("<<fldIntPhone>>", "<<InternationalPhone>>")
                .LabelContent = .LabelContent.Replace("<<fldInvoiceBalance>>", "<<InvoiceBalance>>")
                .LabelContent = .LabelContent.Replace("<<fldInvoiceBalanceTotal>>", "<<InvoiceBalanceTotal>>")
                .LabelContent = .LabelContent.Replace("<<fldInvoiceDate>>", "<<InvoiceDate>>")
                .LabelContent = .LabelContent.Replace("<<fldInvoiceDaysPastDue>>", "<<InvoiceDaysPastDue>>")
                .LabelContent = .LabelContent.Replace("<<fldInvoiceNumber>>", "<<InvoiceNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldLastName>>", "<<LastName>>")
                .LabelContent = .LabelContent.Replace("<<fldLocationDesc>>", "<<StatusLocation>>")
                .LabelContent = .LabelContent.Replace("<<fldMobilePhone>>", "<<MobilePhone>>")
                .LabelContent = .LabelContent.Replace("<<fldPager>>", "<<Pager>>")
                .LabelContent = .LabelContent.Replace("<<fldPrintAs>>", "<<PrintAs>>")
                .LabelContent = .LabelContent.Replace("<<fldProfession>>", "<<Profession>>")
                .LabelContent = .LabelContent.Replace("<<fldProject1stExtentionDueDate>>", "<<Project1stExtentionDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProject2ndExtentionDueDate>>", "<<Project2ndExtentionDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectDueDate>>", "<<ProjectDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectEstimate1stQuarterDueDate>>", "<<ProjectEstimate1stQuarterDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectEstimate2ndQuarterDueDate>>", "<<ProjectEstimate2ndQuarterDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectEstimate3rdQuarterDueDate>>", "<<ProjectEstimate3rdQuarterDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectEstimate4thQuarterDueDate>>", "<<ProjectEstimate4thQuarterDueDate>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectStatusDesc>>", "<<StatusDescription>>")
                .LabelContent = .LabelContent.Replace("<<fldProjectYear>>", "<<ProjectYear>>")
                .LabelContent = .LabelContent.Replace("<<fldReferredBy>>", "<<ReferredBy>>")
                .LabelContent = .LabelContent.Replace("<<fldSalutation>>", "<<Salutation>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleDate>>", "<<AppointmentDate>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleDuration>>", "<<AppointmentDuration>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleLongDate>>", "<<AppointmentDateLong>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleNotes>>", "<<AppointmentNotes>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleTime>>", "<<AppointmentTime>>")
                .LabelContent = .LabelContent.Replace("<<fldScheduleTypeDesc>>", "<<ScheduleType>>")
                .LabelContent = .LabelContent.Replace("<<fldSocialSecurityNum>>", "<<SocialSecurityNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldStaff>>", "<<Staff>>")
                .LabelContent = .LabelContent.Replace("<<fldStateBoardNumber>>", "<<StateBoardNumber>>")
                .LabelContent = .LabelContent.Replace("<<fldTaxPrepFee>>", "<<TaxPrepFee>>")
                .LabelContent = .LabelContent.Replace("<<fldTaxYear>>", "<<TaxYear>>")
                .LabelContent = .LabelContent.Replace("<<fldTechSupportPhone>>", "<<TechSupportPhone>>")
                .LabelContent = .LabelContent.Replace("<<fldTitle>>", "<<Title>>")
                .LabelContent = .LabelContent.Replace("<<fldWebAddress>>", "<<WebAddress>>")
                .LabelContent = .LabelContent.Replace("<<fldWorkExtension>>", "<<WorkExtension>>")
                .LabelContent = .LabelContent.Replace("<<fldWorkPhone>>", "<<WorkPhone>>")
                .LabelContent = .LabelContent.Replace("<<fldZipCode>>", "<<ZipCode>>")
                .LabelContent = .LabelContent.Replace("<<fldZipcode>>", "<<ZipCode>>")

                .LabelContent = .LabelContent.Replace("<<NextMonthAndYear>>", "<<NextMonthYear>>")
                .LabelContent = .LabelContent.Replace("<<PreviousMonthAndYear>>", "<<PreviousMonthYear>>")
                .LabelContent = .LabelContent.Replace("<<StatusEmp>>", "<<StatusStaff>>")
            End With
            ' Each label config is saved after its replacements, as with the letters.
            lcm.Save(lc)
        Next
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateEmployeeSortOrder()
        ' There is no WHERE clause, so every employee row's NumberSortOrder is overwritten with
        ' its fldSortOrder value.
        RunSQL("UPDATE tblEmployees SET NumberSortOrder = fldSortOrder")
    End Sub
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateFormLetterSignature()
        Dim FormLetterMgr = New FormLetterManager
        For Each fl As FormLetter In FormLetterMgr
            ' When the signature's FromRTF result is empty, the stored signature is set to an
            ' empty string. Otherwise it is left as is.
            If fl.Signature.FromRTF = String.Empty Then
                fl.Signature = ""
            End If
            ' Every letter is saved, changed or not.
            FormLetterMgr.Save(fl)
        Next
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateStaffSignatures()
        Dim mgr As New EmployeeManager(True)
        For Each emp As Employee In mgr
            ' Only employees with no SignatureGraphic get a generated one; existing graphics are
            ' never replaced.
            If emp.SignatureGraphic Is Nothing Then
                emp.SignatureGraphicAsImage = emp.CreateEmployeeSignature
            End If
        Next
        ' One Save after the loop persists all changed employees. If CreateEmployeeSignature
        ' throws partway through, the loop exits before this line and nothing is saved.
        mgr.Save()
    End Sub
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateTimeCardBillableRateFor085UpdateIssue()
        ' The start of the window is when version 2011.179 was recorded, or a fallback chosen by
        ' GetVersionInstallDate.
        Dim upgradeDate As Date = GetVersionInstallDate(2011.179)
        ' The window runs from that date to five days after now, so cards dated slightly in the
        ' future are included.
        Using mgr As New TimeCardManager(upgradeDate, Date.Now.AddDays(5), False)
            DisplayProgress("Evaluating Time...", 100, 0)
            ' The total is read once before the loop. intCount is passed before it is incremented,
            ' so progress runs from 0 to total-1, then is forced to 100 of 100 after the loop.
            Dim total As Integer = mgr.Count, intCount As Integer = 0
            For Each tm In mgr
                DisplayProgress("Evaluating tm...", total, intCount, True, True)
                ' Any exception while evaluating one card is caught. The loop then continues with
                ' the next card, and changes already made to the failing card stay in place.
                Try
                    Dim rate As Double = FindBillingRate(tm.WorkCodeID.Value, tm.EmployeeID, tm.ContactID.Value, tm.ProjectID.Value)
                    ' A rate is applied only to cards not yet billable. For example, a
                    ' non-billable card with a found rate of 75 gets BillableRate 75 and Billable
                    ' True, while an already billable card keeps its existing rate.
                    If rate > 0 AndAlso Not tm.Billable Then
                        tm.BillableRate = rate
                        ' This is always True here, since rate > 0 was just checked.
                        tm.Billable = rate > 0
                    End If
                    ' Billable mileage or expense items make the card billable even without a
                    ' rate. For example, a card with rate 0 and one billable mileage item ends
                    ' Billable True with BillableRate unchanged.
                    If tm.MileageItems.Where(Function(mi) mi.Billable).Count > 0 Then
                        tm.Billable = True
                    End If
                    If tm.ExpenseItems.Where(Function(mi) mi.Billable).Count > 0 Then
                        tm.Billable = True
                    End If
                Catch ex As Exception

                End Try
                ' The counter advances even after a caught failure, so progress keeps pace with
                ' the cards.
                intCount += 1

            Next
            DisplayProgress("Evaluating Time...", 100, 100, True, True)
            HideProgress()
            ' All card changes are saved in one call, inside the Using block so the manager is
            ' still alive.
            mgr.Save()
        End Using
        CloseProgressForm()
    End Sub

    ''' <summary>
    ''' Returns the date tied to an exact version row in tblDBVersion. If none exists, it uses a row
    ''' with a higher version, and otherwise today's date. For example, with no row for 2011.179 but
    ''' a row for 2011.2, that later row's date is returned.
    ''' </summary>
    Private Function GetVersionInstallDate(ByVal version As Double) As Date
        ' nz turns a missing lookup result into NullDate, which the checks below treat as "not
        ' found".
        Dim vd As Date = CDate(nz(DLookup("fldDate", "tblDBVersion", "fldVersion = " & CStr(version)), NullDate))
        If vd = NullDate Then
            ' The fallback accepts any row with a greater version number; which one DLookup picks
            ' among several depends on DLookup.
            vd = CDate(nz(DLookup("fldDate", "tblDBVersion", "fldVersion > " & CStr(version)), NullDate))
        End If
        ' With no matching rows at all, the window starts at today's midnight.
        If vd = NullDate Then vd = Date.Now.Date
        Return vd
    End Function

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub RefreshProjectAlerts()
        Const strMsg As String = "Evaluating Project Alerts...."
        ' The first progress call shows 0 of 100 before the project count is known.
        DisplayProgress(strMsg, 100, 0, True)
        Using mgr As New ProjectManager(False)
            Dim count As Integer = mgr.Count
            Dim i As Integer = 0
            For Each prj As Project In mgr
                ' i is incremented before the progress call, so the first project shows as 1 of
                ' count and the last as count of count.
                i += 1
                DisplayProgress(strMsg, count, i, True, True)
                ' Each project is evaluated in turn; this method calls no Save itself.
                Project.EvaluateAlerts(prj, Nothing)
            Next
        End Using
        HideProgress()
        CloseProgressForm()
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True, Description:="Rollover Automatically can not be on if there is an intial assignment specified for the project.")> _
    Public Sub UpdateProjectDefinitionsAutoRolloverSettings()
        ' ISNULL maps a NULL status ID to 0, so only definitions with a positive default status ID
        ' have automatic rollover turned off.
        RunSQL("UPDATE valTblProjectDescriptions SET RolloverAutomatically = 0 WHERE ISNULL(fldProjectDefaultStatusID, 0) > 0")
    End Sub
    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateProjectDocs()
        'check all project docs, if it doesn't have an associated project relationship, add one
        Dim mgrR As New DocEventRelationshipManager
        ' Documents are loaded once. For each project document, the whole relationship list is
        ' scanned, so the work grows with documents times relationships.
        Dim mgrD As New DocumentManager(False)
        Dim NeedsUpdate As Boolean = True
        For Each d In mgrD
            ' The flag is reset per document, so one document's match never carries over to the
            ' next.
            NeedsUpdate = True
            ' Documents with no project ID, or an ID of 0 or less, are skipped.
            If d.ProjectID > 0 Then
                For Each r In mgrR
                    If r.EventTypeID = DocEventType.Project Then
                        ' A match needs a Project-type relationship with both the same project ID
                        ' and the same document ID.
                        If r.EventID = d.ProjectID AndAlso r.DocumentID = d.DocumentID Then
                            'already has an association
                            NeedsUpdate = False
                            Exit For
                        End If
                    End If
                Next
                ' A new relationship is added only when the scan found none, so running this again
                ' adds no duplicates for documents already linked.
                If NeedsUpdate Then
                    Dim r1 = mgrR.AddNew
                    r1.EventTypeID = DocEventType.Project
                    r1.DocumentID = d.DocumentID
                    r1.EventDesc = "Project"
                    r1.EventID = d.ProjectID.Value
                    ' Each new relationship is saved immediately rather than in a batch at the
                    ' end.
                    mgrR.Save(r1)
                End If
            End If
        Next
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub UpdateProjectsWithNullCompletedValues()
        ' Only NULL values are set to 0; rows that already hold a value are left alone.
        RunSQL("UPDATE tblProject SET fldProjectCompleted = 0 WHERE fldProjectCompleted IS NULL")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub FixCustomReportSerializedString()
        ' The LIKE filter limits the update to rows containing the exact "false" element. Within
        ' each such row, replace changes every occurrence to 0.
        ScalarConnection.RunSql("update ReportsCustom set SerializedString = replace( SerializedString, '<WIPSubGrpOrder>false</WIPSubGrpOrder>', '<WIPSubGrpOrder>0</WIPSubGrpOrder>' ) from ReportsCustom where SerializedString like '%<WIPSubGrpOrder>false</WIPSubGrpOrder>%'")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub FixActualTimeField()
        ' Actual time is copied from total time when it is NULL, 0 or above 2000. For example, a
        ' row with actual time 2500 or NULL takes its fldTimeCardTotalTime value, while 1500 is
        ' kept.
        RunSQL("UPDATE tblTimeCard SET TimeCardActualTime = fldTimeCardTotalTime WHERE ISNULL(TimeCardActualTime, 0) = 0 OR ISNULL(TimeCardActualTime, 0) > 2000 ")
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub CreateProjectNoteActivityListItems()
        ' Both managers are disposed when the Using block ends, whether or not an employee's
        ' rebuild throws.
        Using actMgr As New ActivityManager(ActivityManager.TimeSpanEnum.Days4), mgrEmp As New EmployeeManager(Load_Type.LoadAll)
            For Each emp As Employee In mgrEmp
                ' Project notes are rebuilt once per employee, with Projects set to True in the
                ' rebuild arguments.
                actMgr.FillProjectNotes(New ActivityManager.RebuildEventArgs(emp.EmployeeID) With {.Projects = True})
            Next
        End Using
    End Sub

    <CustomFunction(IsCustomFunction:=True, IsVisible:=True)> _
    Public Sub InitializeExpenseMileageDesc()
        ' Two UPDATE statements run in one batch. Contacts whose description source is 1 keep
        ' their text, and under SQL NULL rules rows with a NULL source also fail "<> 1" and are
        ' left alone. The company info table is updated with no condition.
        RunSQL("update tblContacts set fldInvoiceDefaultTotalLineDescExp = 'Expense / Mileage' where fldInvoiceTotalLineDescExpSource <> 1 update tblMyCompanyInfo set fldInvoiceDefaultTotalLineDescExp = 'Expense / Mileage'")
    End Sub

End Class
