' Dispatches one named database maintenance step to the routine on this instance that carries it
' out. RunCustomQueries compares the name it is given against string keys in a single Select Case
' and calls the routine for the first key that matches. Because every routine runs on the same
' object, they share whatever state the instance holds. The dispatcher imposes no order between
' steps; any sequence comes only from the order in which a caller passes names. Names that match
' no key do nothing, and exceptions thrown by a routine are not caught here, so they reach the
' caller.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports PortalServices

Partial Public Class DatabaseUpdate
    Implements IDisposable

    ''' <summary>
    ''' Runs at most one routine per call, picked by exact equality with a literal key. Most keys
    ''' include their surrounding braces, so the caller must pass the braces as part of the name. A
    ''' Nothing or empty name equals no key, so the method returns without touching the database.
    ''' </summary>
    Public Sub RunCustomQueries(ByVal queryName As String)
        ' There is no Case Else, so a misspelled or unknown key is ignored rather than reported.
        ' The Sub returns nothing, so a caller cannot tell from this method whether any routine
        ' actually ran. Cases are tested from the top and the first match wins, so if the same key
        ' text were added twice, only the upper routine would ever run.
        Select Case queryName
            ' Each matched routine is an ordinary synchronous Sub call, so control returns here,
            ' and then to the caller, only after that routine has finished. Any exception it
            ' throws ends the Select Case at once.
            Case "{ConvertDocumentReviews}"
                ConvertDocumentReviews()

            Case "{PopulateReportsTable}"
                PopulateReportsTable()

            ' This key is recognized but its body is empty; matching it leaves the Select Case
            ' with no routine called, which has the same effect as passing a name that is not
            ' listed.
            Case "{ConvertInvoices}"

            Case "{UpdateInvoiceLateFees}"
                UpdateInvoiceLateFees()

            Case "{UpdateProjectBudgets}"
                UpdateProjectBudgets()

            Case "{FixNullExpenseMileageItems}"
                FixNullExpenseMileageItems()

            Case "{UpdateLineItemGroupHeaderName}"
                UpdateLineItemGroupHeaderName()

            Case "{UpdateLineItemsToMatchInvoice}"
                UpdateLineItemsToMatchInvoice()

            Case "{UpdateProjectCurrentStatusID}"
                UpdateProjectCurrentStatusID()

            Case "{FixImportedContactInvoiceSettings}"
                FixImportedContactInvoiceSettings()

            Case "{FixOrphanedTimeCardInvoiceIDs}"
                FixOrphanedTimeCardInvoiceIDs()

            Case "{ExaminePaidInFullInvoices}"
                ExaminePaidInFullInvoices()

            Case "{UpdateNullBillingDescFields}"
                UpdateNullBillingDescFields()

            Case "{UpdateInvoiceDates}"
                UpdateInvoiceDates()

            Case "{UpdateNullDFPasswordData}"
                UpdateNullDFPasswordData()

            Case "{FixDupLineItems}"
                FixDupLineItems()

            Case "{ExamineLateFees}"
                ExamineLateFees()

            Case "{PopulateDefaultAutoTextValues}"
                PopulateDefaultAutoTextValues()

            Case "{FixProjectPriorityField}"
                FixProjectPriorityField()

            Case "{UpdateInvoiceStatusForEmptyStatuses}"
                UpdateInvoiceStatusForEmptyStatuses()

            Case "{VerifyInvoiceStatusAccuracy}"
                VerifyInvoiceStatusAccuracy()

            Case "{UpdateStatusDates}"
                UpdateStatusDates()

            Case "{AddUnprocessedProjectEvents}"
                AddUnprocessedProjectEvents()

            Case "{RunDatabaseIntegrityCheck}"
                RunDatabaseIntegrityCheck()

            Case "{UpdateSalesTaxDescription}"
                UpdateSalesTaxDescription()

            Case "{UpdateToDoDates}"
                UpdateToDoDates()

            Case "{FixProjectDescriptionNullDates}"
                FixProjectDescriptionNullDates()

            Case "{FixProjectCurrentStatus}"
                FixProjectCurrentStatus()

            Case "{FixInvoiceStatuses}"
                FixInvoiceStatuses()

            Case "{FixCrossLinkedTimeCardProjects}"
                FixCrossLinkedTimeCardProjects()

            Case "{UpdateReminderDates}"
                UpdateReminderDates()

            Case "{FixPIDates}"
                FixPIDates()

            Case "{UpdateRTFGroupHeaderNames}"
                UpdateRTFGroupHeaderNames()

            Case "{FixToDoAndCallPopupDates}"
                FixToDoAndCallPopupDates()

            Case "{SetLateFeeSettings}"
                SetLateFeeSettings()

            Case "{UpdateEventReminders}"
                UpdateEventReminders()

            Case "{FixNullCurrentStatus}"
                FixNullCurrentStatus()

            Case "{CheckApportioning}"
                CheckApportioning()

            Case "{UpdateMissingProjectDescriptions}"
                UpdateMissingProjectDescriptions()

            Case "{FixToDoReminderDateTimes}"
                FixToDoReminderDateTimes()

            Case "{FixCallActivityList}"
                FixCallActivityList()

            Case "{FixZeroDollarBudgetItems}"
                FixZeroDollarBudgetItems()

            Case "{FindPreviousProjectID}"
                FindPreviousProjectID()

            Case "{FixStaffRights}"
                FixStaffRights()

            Case "{UpdateActivityListForCalls}"
                UpdateActivityListForCalls()

            Case "{UpdateEntityType}"
                UpdateEntityType()

            Case "{UpdateProjectPromptIfWIPExists}"
                UpdateProjectPromptIfWIPExists()

            Case "{UpdateProjectRollover}"
                UpdateProjectRollover()

            Case "{PushTimeCardExpenseMileageValues}"
                PushTimeCardExpenseMileageValues()

            Case "{FixNullTotalTime}"
                FixNullTotalTime()

            Case "{FixProjectNoteRollover}"
                FixProjectNoteRollover()

            Case "{CleanTimeCardProjectID}"
                CleanTimeCardProjectID()

            Case "{PopulateTCOverrideDate}"
                PopulateTCOverrideDate()

            ' Like the other empty Case bodies, a match here runs nothing and returns; the
            ' trailing marker is only a comment and does not change the match.
            Case "{UpdateTimeCardOverRides}" 'SkipCT060

            Case "{FixQuickBooksCreditMemos}"
                FixQuickBooksCreditMemos()

            Case "{FixAllowProjNoteToTC}"
                FixAllowProjNoteToTC()

            Case "{FixProjectNoteActName}"
                FixProjectNoteActName()

            Case "{PopulateNewInvoiceSettings}" 'CT107.6
                PopulateNewInvoiceSettings()

            Case "{FixProjectExtensions}"
                FixProjectExtensions()

            Case "{FixZerodTimeCardStaff}" 'CT094.2
                FixZerodTimeCardStaff()

            Case "{UpdateFormLetterMergeFields}" 'CT107
                UpdateFormLetterMergeFields()

            Case "{UpdateEmployeeSortOrder}" 'CT107.6
                UpdateEmployeeSortOrder()

            Case "{UpdateFormLetterSignature}" 'CT108
                UpdateFormLetterSignature()

            Case "{UpdateStaffSignatures}" 'CT110
                UpdateStaffSignatures()

            Case "{UpdateTimeCardBillableRateFor085UpdateIssue}" 'CT110
                UpdateTimeCardBillableRateFor085UpdateIssue()

            Case "{UpdateProjectDocs}" 'CT111
                UpdateProjectDocs()

            Case "{UpdateProjectDefinitionsAutoRolloverSettings}" 'CT112
                UpdateProjectDefinitionsAutoRolloverSettings()

            Case "{UpdateProjectsWithNullCompletedValues}" 'CT117
                UpdateProjectsWithNullCompletedValues()

            Case "{FixCustomReportSerializedString}"
                FixCustomReportSerializedString()

            Case "{FixActualTimeField}" 'CT134
                FixActualTimeField()

            Case "{CreateProjectNoteActivityListItems}" 'CT138
                CreateProjectNoteActivityListItems()

            Case "{InitializeExpenseMileageDesc}"
                InitializeExpenseMileageDesc()

            Case "{UpdateContactGroupsTable}"
                UpdateContactGroupsTable()

            Case "{UpdateContactTitles}"
                UpdateContactTitles()

            Case "{UpdateExtentionDueDates}"
                UpdateExtentionDueDates()

            Case "{SetAlwaysUseThisDateDefault}"
                SetAlwaysUseThisDateDefault()

            Case "{UpdateContactGroupTypeID}"
                UpdateContactGroupTypeID()

            Case "{UpdateBudgetRollOverOption}"
                UpdateBudgetRollOverOption()

            Case "{FixAssignmentDates}"
                FixAssignmentDates()

            Case "{ConvertExistingBudgetItems}"
                ConvertExistingBudgetItems()

            Case "{SetDefaultAddToActivityList}"
                SetDefaultAddToActivityList()

            Case "{UpdateFileNameDefaults}"
                UpdateFileNameDefaults()

            Case "{ResetDepartmentTables}"
                ResetDepartmentTables()

            Case "{UpdateDocEventRelationships}"
                UpdateDocEventRelationships()

            Case "{ValidateOverrides}"
                ValidateOverrides()

            Case "{FixProjectReceivedDate}"
                FixProjectReceivedDate()

            Case "{UpdateAssignmentActualHours}" 'CT153
                UpdateAssignmentActualHours()

            Case "{RemoveBlankDocumentRelations}" 'CT155
                RemoveBlankDocumentRelations()

            Case "{UpdateProjectNoteRights}" 'CT155
                UpdateProjectNoteRights()

            Case "{UpdateContactCountries}" 'CT158 Updates contact countries to the correct format
                UpdateContactCountries()

            Case "{UpdateProFileID}" 'CT167
                UpdateProFileID()

            ' Matching depends only on the name, not on whether the step has run before. Passing
            ' the same key twice calls its routine twice, so any protection against repeating a
            ' one-time conversion must come from the routine or from the caller.
            Case "{EncryptSensitiveFields}" 'CT176
                EncryptSensitiveFields()

            Case "{UpdateNullProjectNoteRights}" 'CT179
                UpdateNullProjectNoteRights()

            Case "{UpdatevaltblTaxRegions}"
                UpdatevaltblTaxRegions()

            Case "{UpdatePreDefFileNames}"
                UpdatePreDefFileNames()

            Case "{CorrectBadTaxRegionData}"
                CorrectBadTaxRegionData()

            Case "{IncreaseFEINdatatype}"
                IncreaseFEINdatatype()

            Case "{FixLacerteRelationshipNumberDataType}"
                FixLacerteRelationshipNumberDataType()

            Case "{FixLastProjectHoursDataType}"
                ' The trailing marker sits on the call line rather than the Case line; it is a
                ' comment and has no effect on which key is matched.
                FixLastProjectHoursDataType() 'YE033

            ' The key text differs from the routine's name, so searching for the key will not find
            ' the routine directly; this Case is the only link between them.
            Case "{EncryptReviews}" 'CT188
                EncryptEmployeeReviews()

            ' Another key whose text does not match the routine it calls; a caller passes the key
            ' shown in the Case, not the routine name.
            Case "{UpdateOriginalIDs}"
                UpdateInvoiceAndPaymentIDs()


            Case "{SetLacerteFilePath}"
                SetLacerteFilePath()

            Case "{FixMyCompanyInfoData}" 'CT224
                ' Unlike its neighbours, this step calls a member of Utility instead of a member
                ' of this class, and it passes no arguments, so this instance is not handed to it.
                Utility.FixMyCompanyInfoData()

            Case "{FixMyCompanyInfoInvalidValues}" 'CT274
                FixMyCompanyInfoInvalidValues()

            Case "{CreateSQLRegexFunctions}" 'CT226
                CreateSQLRegexFunctions()

            Case "{UpdateFlatRateInvoiceCode}" 'CT232
                UpdateFlatRateInvoiceCode()

            Case "{CreateEstateGiftEntities}" 'CT232
                CreateEstateGiftEntities()

            ' Empty body: the key is accepted and nothing runs.
            Case "{FixBadHolidays}" 'YE002

            Case "{FixPrivateStaffIDDataType}" 'YE006
                FixPrivateStaffIDDataType()

            Case "{FixWorkCodesCurrentNullIssue}"
                FixWorkCodesCurrentNullIssue()

            Case "{UpdatePermanentNotes}" 'CT260
                UpdatePermanentNotes()

            Case "{AddDocumentEventIndexes}"
                AddDocumentEventIndexes()

            Case "{AddTimeCardIndexes}"
                AddTimeCardIndexes()

            Case "{AddWipIndexes}"
                AddWipIndexes()

            Case "{UpdateProFileLocationTable}"
                UpdateProFileLocationTable()

            ' One key runs six tuning routines in a fixed order within the same call. If an
            ' earlier one throws, the later ones do not run, because nothing here catches the
            ' exception.
            Case "{database_tuning_001-006}"
                database_tuning_001()
                database_tuning_002()
                database_tuning_003()
                database_tuning_004()
                database_tuning_005()
                database_tuning_006()

            ' The key and the routine it calls have different names; this Case is the only place
            ' that connects them.
            Case "{InstallTallano}"
                InstallHollingren()

            Case "{SetDocumentCategoryDefaults}"
                SetDocumentCategoryDefaults()

            Case "{FixPortalAPIKeyField}" 'CT356
                FixPortalAPIKeyField()

            Case "{FixContactUpdateQueue}" 'YE007
                FixContactUpdateQueue()

            ' Empty body, so a match here performs no work.
            Case "{FixStateTableIssues}" 'YE013

            Case "{FixCountries}" 'YE009
                FixCountries()

            Case "{SetProfileIncludeInvoices}" 'YE013
                SetProfileIncludeInvoices()

            ' Empty body: the key still matches, and its routine call is absent, so nothing is
            ' changed.
            Case "{FixtblAutoReminderIntervals}" 'YE013 - no longer needed at this point

            Case "{FixvalTblProjectStatusesUnprocessed}" 'YE013
                FixvalTblProjectStatusesUnprocessed()

            Case "{UpdateSyncToLacerteDefaultValues}" 'YE017
                UpdateSyncToLacerteDefaultValues()

            Case "{UpdateInvoiceTaxRateFieldType}" 'YT004
                UpdateInvoiceTaxRateFieldType()

            Case "{FixProjectActualHours}" 'YE027
                FixProjectActualHours()

            Case "{SetStatusOptionDefaults}" 'YE027
                SetStatusOptionDefaults()

            Case "{AddBankInfoItems}" 'YE027
                AddBankInfoItems()

            Case "{FixStatusOptionsSource}" 'YA04
                FixStatusOptionsSource()

            Case "{UpdateFormLetterSignatureLength}" 'YA04
                UpdateFormLetterSignatureLength()

            Case "{IncreaseFirstAndLastNameLength}" 'YA04
                IncreaseFirstAndLastNameLength()

            Case "{SetProjectDefinitionReminderValues}" 'YA04
                SetProjectDefinitionReminderValues()

            Case "{AddCrexendoTables}" 'YA20
                AddCrexendoTables()

            Case "{UpdateDBVersion}" 'YA21
                UpdateDBVersion()

            Case "{RemoveBadLateChargeData}" 'YA21.1
                RemoveBadLateChargeData()

            Case "{FixTemplateSpelling}" 'YA21.2
                FixTemplateSpelling()

            Case "{AddEmancipationDay}" 'YA21.2
                AddEmancipationDay()

            Case "{DeleteExtIdColumns}" 'YA21.8
                DeleteExtIdColumns()

            Case "{DeleteCreatedByApiColumns}" 'YA21.8
                DeleteCreatedByApiColumns()

            Case "{DepositPaymentTableFix}" 'YA22.5
                DepositPaymentTableFix()

            Case "{UpdateEmployeeDeptRelationships}" 'YA26.0
                UpdateEmployeeDeptRelationships()

            ' This is the only key written without braces, so the caller must pass the bare text
            ' CreateProfitLossReportIndexes; the braced form of the name would match nothing and
            ' be silently ignored.
            Case "CreateProfitLossReportIndexes"
                CreateProfitLossReportIndexes()

            Case "{UpdateCallsAndNotesDatatypes}"
                UpdateCallsAndNotesDatatypes()

            Case "{CreateAPXEmployeeIDForeignKey}"
                CreateAPXEmployeeIDForeignKey()

            Case "{CreateADForeignKey}" 'YE025
                CreateADForeignKey()

            Case "{FixProjectInvoicesBillingContactOrphans}" 'YE031
                FixProjectInvoicesBillingContactOrphans()

            Case "{FixContactsOrphanedBillingTierMultipliers}" 'YE031
                FixContactsOrphanedBillingTierMultipliers()

            Case "{UpdateAPXPayNowExpirationDatesToFirmportal}"
                UpdateAPXPayNowExpirationDatesToFirmportal()

            Case "{UpdateProjectCurrentStatusRepID}"
                UpdateProjectCurrentStatusRepID()

            Case "{UpdateAPXMerchantIDLength}" 'YT001
                UpdateAPXMerchantIDLength()

            Case "{UpdateAPXPayerIDLength}" 'YT001
                UpdateAPXPayerIDLength()

            Case "{CleanUpAPXFields}" ' YT002
                CleanUpAPXFields()

            Case "{UpdateAPXPayNowEmailTemplate}" 'FirmPortal2 merge
                UpdateAPXPayNowEmailTemplate()

            ' Visual Basic Case blocks do not fall through, so this key does nothing even though
            ' the next Case follows directly. The routine named UpdatePortalContactTaxEntities
            ' runs only under the key ending in Again further down.
            Case "{UpdatePortalContactTaxEntities}"
            Case "{CreateStringInitCapFunction}" 'YT010
                CreateStringInitCapFunction()

            Case "{CreateBillingStatementReportIndexes}" 'YE015
                CreateBillingStatementReportIndexes()

            Case "{SetPortal2AutoDownloadEnabled}" 'YE017
                SetPortal2AutoDownloadEnabled()

            ' Empty body; a match returns without calling anything.
            Case "{UpdateAPXPaymentMethodAssignment}"

            ' Empty body, so the key matches but no routine is called.
            Case "{UpdatePortalContactTaxEntityInformation}"

            Case "{UpdatePortalAutodownloadFlags}" 'YE033
                UpdatePortalAutodownloadFlags()

            Case "{FixPayNowEmailSignatureColor}"
                FixPayNowEmailSignatureColor() 'YE026.1

            Case "{AddDescriptionToRetainerRequestEmails}" 'YE027
                AddDescriptionToRetainerRequestEmails()

            ' This key runs UpdatePortalContactTaxEntities, which the plain-named key above does
            ' not reach. A caller therefore has to use this longer name to get that update.
            Case "{UpdatePortalContactTaxEntitiesAgain}"
                UpdatePortalContactTaxEntities()

            Case "{CreateMoreProfitLossReportIndexes}" 'YE027 more PL indexes
                CreateMoreProfitLossReportIndexes()

            Case "{SyncDocumentDetailsToFirmPortal}" 'YE031
                ' This is the last key handled. A new step needs its own Case with a distinct key,
                ' because the dispatcher looks up routines only through these literal comparisons
                ' and has no table or reflection that would find a new routine on its own.
                SyncDocumentDetailsToFirmPortal()

        End Select
    End Sub

End Class
