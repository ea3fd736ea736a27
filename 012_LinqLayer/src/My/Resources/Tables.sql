/* Tables: the PelriNorPro database: every table the program reads and writes, with its keys.
   DatabaseUpdate runs it on a database that has none of them yet (AddTables), then States and
   averyLabels; the update list (dbVersion) stamps the version in tblDBVersion. */
CREATE TABLE [dbo].[AssignmentCheckList] (
    [AssignmentCheckListID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[AssignmentCheckListItemGroup] (
    [AssignmentCheckListItemGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [StatusDescriptionID] int NULL,
    [ProjectDescriptionID] int NULL,
    [CheckListItemDescription] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[AuditData] (
    [AuditID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Object] nvarchar(255) NULL,
    [ObjectID] int NULL,
    [AuditType] int NULL,
    [AuditedBy] int NULL,
    [AuditDate] datetime NULL,
    [AuditData] nvarchar(max) NULL,
    [ComputerID] int NULL,
    [ComputerLoginNameID] int NULL
)
GO

CREATE TABLE [dbo].[AutoTextDefinitions] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] nvarchar(max) NULL,
    [EmployeeID] int NULL,
    [Enabled] bit NULL,
    [IsGlobal] bit NULL,
    [Key] nvarchar(50) NULL,
    [TypeID] int NULL,
    [Value] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[BankInfo] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AccountNumber] nvarchar(max) NULL,
    [RoutingNumber] nvarchar(max) NULL,
    [BankAddress] nvarchar(max) NULL,
    [CompanyAddress] nvarchar(max) NULL,
    [CompanyID] int NULL
)
GO

CREATE TABLE [dbo].[CallerIndex] (
    [CallerIndexID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [AltContactID] int NULL,
    [FamilyInfoID] int NULL,
    [Type] int NULL,
    [Phone] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[CheckListItems] (
    [CheckListItemID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AssignmentID] int NULL,
    [TaskTypeID] int NULL,
    [Description] nvarchar(max) NULL,
    [Completed] bit NULL
)
GO

CREATE TABLE [dbo].[ClientHistory] (
    [ClientHistoryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [DateTime] datetime NULL,
    [Emailed] bit NULL,
    [EmployeeID] int NULL,
    [FormLetterID] int NULL,
    [Printed] bit NULL
)
GO

CREATE TABLE [dbo].[CompanyGroups] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [GroupName] nvarchar(64) NULL
)
GO

CREATE TABLE [dbo].[ContactGroupContact] (
    [ContactGroupContactID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactGroupID] int NULL,
    [ContactID] int NULL,
    [ContactTypeID] int NULL
)
GO

CREATE TABLE [dbo].[ContactGroups] (
    [ContactGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Caption] nvarchar(255) NULL,
    [IsCurrent] bit NULL
)
GO

CREATE TABLE [dbo].[ContactInformation] (
    [ContactInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [TwitterPageLink] nvarchar(255) NULL,
    [FacebookPageLink] nvarchar(255) NULL,
    [LinkedInPageLink] nvarchar(255) NULL,
    [ContactImage] varbinary(max) NULL,
    [ImageSource] int NULL,
    [MapImage] varbinary(max) NULL,
    [MapSource] int NULL,
    [fldInvoicePrintStaffSource] int NULL,
    [fldInvoiceDefaultPrintStaff] bit NULL,
    [fldSalesTaxDesc] nvarchar(50) NULL,
    [fldSalesTaxDescSource] int NULL,
    [fldInvoiceDefaultPrintStaffOptions] int NULL,
    [fldInvoicePrintStaffOptionsSource] int NULL,
    [PortalID] int NULL,
    [PortalUserID] int NULL,
    [HideZeroTimeCards] bit NULL,
    [HideZeroTimeCardsSource] int NULL,
    [ContactMessage] nvarchar(max) NULL,
    [PageMargin] int NULL,
    [PageMarginSource] int NULL,
    [PrintGrandSubtotal] bit NULL,
    [PrintGrandSubtotalSource] int NULL,
    [PrintSecondPageHeader] bit NULL,
    [PrintSecondPageHeaderSource] int NULL,
    [AlwaysPrintAmountInTotals] bit NULL,
    [AlwaysPrintAmountInTotalsSource] int NULL,
    [SummarizeExpense] bit NULL,
    [SummarizeExpenseSource] int NULL,
    [PrintAccountNumber] bit NULL,
    [PrintAccountNumberSource] int NULL,
    [PrintExpense] bit NULL,
    [PrintExpenseSource] int NULL,
    [GrandSubtotalDesc] nvarchar(50) NULL,
    [GrandSubtotalDescSource] int NULL,
    [TopMargin] int NULL,
    [TopMarginSource] int NULL,
    [IncludeInFormLetters] bit NULL,
    [SensitiveInfo] xml NULL,
    [ProFileID] nvarchar(max) NULL,
    [TaxRegionID] int NULL,
    [fldSalesTaxDesc2] nvarchar(100) NULL,
    [fldSalesTaxDescSource2] int NULL,
    [LacerteSyncDate] datetime NULL,
    [LacerteAttemptedSyncDate] datetime NULL,
    [InvoiceFooterSize] int NULL,
    [InvoiceFooterSource] int NULL,
    [fldAllowAutoreminderEmails] bit NULL,
    [fldAutoreminderTextSetting] nvarchar(3) NULL,
    [PrintProgressBillTitleSource] int NULL,
    [PrintProgressBillTitle] bit NULL,
    [BillingEmailAddresses] nvarchar(max) NULL,
    [IncludeInvoiceReportsSource] int NULL,
    [IncludeStatementOnInvoice] bit NULL,
    [IncludeWipReportOnInvoice] bit NULL,
    [LateFeeGracePeriodSource] int NULL,
    [LateFeeGracePeriod] int NULL,
    [MonthlyInterestRate] float NULL,
    [LateFeeGracePeriodUnit] int NULL,
    [LateFeeDoNotCalcOptionSource] int NULL,
    [LateFeeDoNotCalcOption] int NULL,
    [LateFeeDoNotCalcDays] int NULL,
    [LateFeeInterestPeriod] int NULL,
    [LateFeeInterestPeriodUnit] int NULL,
    [LateFeeInterestPeriodSoruce] int NULL
)
GO

CREATE TABLE [dbo].[DemandForceLog] (
    [LogID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActionDate] datetime NULL,
    [AppointmentsSynced] int NULL,
    [ContactsSynced] int NULL,
    [ErrorMessage] nvarchar(max) NULL,
    [IssueAddressed] bit NULL,
    [RawData] nvarchar(max) NULL,
    [Successful] bit NULL,
    [TaxesSynced] int NULL,
    [TransactionsSynced] int NULL
)
GO

CREATE TABLE [dbo].[DocAccessRelation] (
    [DocAccessRelationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AccessTypeID] int NULL,
    [EmployeeID] int NULL,
    [ObjectID] int NULL,
    [ObjectType] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[DocumentReviewRelationships] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocumentID] int NULL,
    [ReviewID] int NULL
)
GO

CREATE TABLE [dbo].[Emails] (
    [EmailID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [SentFrom] nvarchar(255) NULL,
    [SentTo] nvarchar(255) NULL,
    [SentOn] datetime NULL,
    [Subject] nvarchar(255) NULL,
    [Category] int NULL
)
GO

CREATE TABLE [dbo].[EmployeeInformation] (
    [EmployeeInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AltWorkScheduleType] int NULL,
    [EmployeeID] int NULL,
    [IsAltWorkSchedule] bit NULL,
    [ScheduleAppointmentConflictChecking] bit NULL
)
GO

CREATE TABLE [dbo].[EmployeeReviewData] (
    [ReviewID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [isLocked] bit NULL,
    [ReviewDate] datetime NULL,
    [ReviewedEmployeeID] int NULL,
    [ReviewerEmployeeID] int NULL,
    [XMLData] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[EmployeeReviewRatings] (
    [RatingID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[ESignatureFormLetters] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[ESignatureInfo] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [DocumentID] int NULL,
    [DocumentYear] int NULL,
    [DocumentCategoryID] int NULL,
    [DocumentProjectID] int NULL,
    [ESignatureID] int NULL,
    [ESignatureStatus] int NULL,
    [SentDate] datetime NULL,
    [DocumentName] nvarchar(1024) NULL,
    [LastNotificationDate] datetime NULL,
    [ContactName] nvarchar(1024) NULL,
    [Declined] bit NULL,
    [EmailSent] bit NULL,
    [DeclinedReason] nvarchar(max) NULL,
    [DeclinedTime] datetime NULL,
    [SignedBy] nvarchar(max) NULL,
    [ViewedBy] nvarchar(max) NULL,
    [Consented] nvarchar(max) NULL,
    [Inactive] bit NULL,
    [Expired] bit NULL,
    [DeclinedBy] nvarchar(255) NULL,
    [Completed] bit NULL,
    [EmailedTo] nvarchar(max) NULL,
    [SignerCount] int NULL,
    [SignedDocumentID] int NULL,
    [SentBy] int NULL,
    [FormLetterID] int NULL,
    [ESignTemplateID] int NULL,
    [Hidden] bit NULL
)
GO

CREATE TABLE [dbo].[ESignatureKnowledgeBaseQuestions] (
    [ContactID] int NOT NULL,
    [AltContactID] int NOT NULL,
    [Question] nvarchar(max) NULL,
    [Answer] nvarchar(max) NULL,
    CONSTRAINT [PK_ESignatureKnowledgeBaseQuestions] PRIMARY KEY ([ContactID], [AltContactID])
)
GO

CREATE TABLE [dbo].[ESignatureSettings] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NULL,
    [TemplateRequirePIN] bit NULL,
    [TemplateFailAfter3Attempts] bit NULL,
    [TemplateRequireSpouse] bit NULL,
    [TemplateDownload] bit NULL,
    [RequirePIN] bit NULL,
    [FailAfter3Attempts] bit NULL,
    [Download] bit NULL,
    [IRSCompliance] bit NULL
)
GO

CREATE TABLE [dbo].[ESignTemplates] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] nvarchar(128) NULL,
    [DocumentPath] nvarchar(max) NULL,
    [Template] nvarchar(max) NULL,
    [DocumentName] nvarchar(max) NULL,
    [RequirePIN] bit NULL,
    [FailAfter3Attempts] bit NULL,
    [SpouseRequired] bit NULL
)
GO

CREATE TABLE [dbo].[FileAccessTypes] (
    [FileAccessTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DeleteFile] bit NULL,
    [Description] nvarchar(max) NULL,
    [Email] bit NULL,
    [List] bit NULL,
    [Portal] bit NULL,
    [ReadFile] bit NULL,
    [Write] bit NULL
)
GO

CREATE TABLE [dbo].[InvoiceLineItems] (
    [LineItemID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] float NULL,
    [Description] nvarchar(max) NULL,
    [EmployeeID] int NULL,
    [GroupByID] int NULL,
    [GroupByID2] int NULL,
    [GroupHeaderName] nvarchar(255) NULL,
    [InvoiceID] int NULL,
    [IsCustomLineItem] bit NULL,
    [LineItemTypeID] int NULL,
    [ProjectID] int NULL,
    [Quantity] float NULL,
    [ServiceDate] datetime NULL,
    [ShowQuantity] bit NULL,
    [SortOrder] float NULL,
    [WorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[InvoiceLineItemsArchive] (
    [LineID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] nvarchar(max) NULL,
    [EmployeeID] int NULL,
    [InvoiceID] int NULL,
    [LevelOfDetail] int NULL,
    [LineItemID] int NULL,
    [LineItemTypeID] int NULL,
    [ProjectID] int NULL,
    [TimeCardIDs] nvarchar(max) NULL,
    [WorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[LacerteFileLocations] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EntityID] int NULL,
    [CompanyID] int NULL,
    [SyncToLacerte] bit NULL,
    [LacerteFilePath] nvarchar(255) NULL,
    [EntityIDs] nvarchar(max) NULL,
    [LacerteTaxType] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[LinkedQuestionnaires] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [QuestionnaireID] int NOT NULL DEFAULT 0,
    [QuestionID] int NOT NULL DEFAULT 0,
    [AnswerID] int NOT NULL DEFAULT 0,
    [LinkedQuestionnaireID] int NOT NULL DEFAULT 0
)
GO

CREATE TABLE [dbo].[MissingInfoIssuer] (
    [IssuerID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DefaultIssuer] bit NULL,
    [IssuerName] nvarchar(255) NULL,
    [NumberSortOrder] float NULL,
    [SortOrder] float NULL
)
GO

CREATE TABLE [dbo].[MissingInfoItems] (
    [ItemID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ItemDescription] nvarchar(max) NULL,
    [NumberSortOrder] float NULL,
    [SortOrder] float NULL
)
GO

CREATE TABLE [dbo].[NotificationSettings] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [NotificationID] nvarchar(100) NULL,
    [EmployeeID] int NULL,
    [IsAimiEnabled] bit NULL,
    [IsEmailEnabled] bit NULL,
    [IsPersistent] bit NULL
)
GO

CREATE TABLE [dbo].[OLMappings] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EmployeeID] int NULL,
    [EntryID] nvarchar(255) NULL,
    [ItemID] int NULL,
    [ItemType] int NULL
)
GO

CREATE TABLE [dbo].[PortalQuestionnaireChoices] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Xml] xml NULL
)
GO

CREATE TABLE [dbo].[PortalQuestionnaireQuestions] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Xml] xml NULL
)
GO

CREATE TABLE [dbo].[PortalQuestionnaires] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Xml] xml NULL
)
GO

CREATE TABLE [dbo].[PortConfig] (
    [NetworkConfigID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ComputerName] nvarchar(255) NULL,
    [EmployeeID] int NULL,
    [emReceivePort] int NULL,
    [emSendPort] int NULL,
    [IPAddress] nvarchar(255) NULL,
    [otReceivePort] int NULL,
    [otSendPort] int NULL,
    [WindowsUsername] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[ProFileFileLocations] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CompanyID] int NULL,
    [SyncToProFile] bit NULL,
    [ProFileFilePath] nvarchar(255) NULL,
    [ProFileTaxType] nvarchar(50) NULL,
    [EntityIDs] nvarchar(max) NULL,
    [Year] int NULL,
    [ProjectDescriptionID] int NULL
)
GO

CREATE TABLE [dbo].[ProgressBilling] (
    [ProgressBillID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] float NULL,
    [Complete] bit NULL,
    [ContactID] int NULL,
    [Description] nvarchar(max) NULL,
    [DoubleUnderlineGrandTotal] bit NULL,
    [EmailFormat] int NULL,
    [FontSize] int NULL,
    [FontType] nvarchar(255) NULL,
    [PageMargin] int NULL,
    [PrintAccountNumber] bit NULL,
    [PrintOnLetterhead] bit NULL,
    [PrintProgressBillNumber] bit NULL,
    [PrintProgressBillTitle] bit NULL,
    [PrintRemittanceSlip] bit NULL,
    [PrintSeparatorLine] bit NULL,
    [ProgressBillDate] datetime NULL,
    [ProgressBillHeading] nvarchar(max) NULL,
    [ProgressBillNumber] int NULL,
    [ProjectID] int NULL,
    [RemittanceSlipLocation] int NULL,
    [ToBeEmailed] bit NULL,
    [ToBePrinted] bit NULL,
    [TopMargin] int NULL,
    [UnderlineTotals] bit NULL,
    [UseLetterheadGraphic] bit NULL
)
GO

CREATE TABLE [dbo].[ProgressBillingHeading] (
    [ProgressBillHeadingID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ProgressBillHeading] nvarchar(max) NULL,
    [ProgressBillHeadingTitle] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[ProgressBillingInvoice] (
    [ProgressBillInvoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] nvarchar(max) NULL,
    [InvoiceID] int NULL,
    [PreviouslyBilled] bit NULL,
    [ProgressBillID] int NULL
)
GO

CREATE TABLE [dbo].[ProjectBudget] (
    [ProjectBudgetID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AssignmentID] int NULL,
    [BeginDate] datetime NULL,
    [BillingRate] float NULL,
    [BudgetCost] float NULL,
    [BudgetFee] float NULL,
    [BudgetHours] float NULL,
    [BudgetType] int NULL,
    [DueDate] datetime NULL,
    [EmployeeID] int NULL,
    [EndDate] datetime NULL,
    [ProjectID] int NULL,
    [StaffRate] float NULL,
    [WorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[ProjectFormLetter] (
    [ProjectFormLetterID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[ProjectMissingInfo] (
    [fldID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] nvarchar(max) NULL,
    [EmployeeID] int NULL,
    [Issuer] nvarchar(255) NULL,
    [ItemID] int NULL,
    [ProjectID] int NULL,
    [Received] bit NULL,
    [ReceivedDate] datetime NULL
)
GO

CREATE TABLE [dbo].[QuickBooksItems] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [FullName] nvarchar(100) NULL,
    [ListID] nvarchar(20) NULL,
    [StoredValue] nvarchar(128) NULL,
    [ItemType] nvarchar(255) NULL,
    [CompanyID] int NOT NULL DEFAULT 0
)
GO

CREATE TABLE [dbo].[Reports] (
    [ReportID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReportName] nvarchar(255) NULL,
    [LevelOfDetail] int NULL,
    [ReportType] int NULL,
    [ReportCategory] int NULL
)
GO

CREATE TABLE [dbo].[ReportsCustom] (
    [CustomReportID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReportType] int NULL,
    [ReportID] int NULL,
    [AutomationEnabled] bit NULL,
    [SerializedString] nvarchar(max) NULL,
    [AutomationSettings] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[StaffAvailability] (
    [AvailabilityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DayOfMonth] int NULL,
    [DayOfWeekMask] int NULL,
    [Duration] int NULL,
    [Instance] int NULL,
    [Interval] int NULL,
    [MonthOfYear] int NULL,
    [PatternEndDate] datetime NULL,
    [PatternStartDate] datetime NULL,
    [StartTime] datetime NULL,
    [RecurrenceType] int NULL,
    [EmployeeID] int NULL
)
GO

CREATE TABLE [dbo].[StaffAvailabilityExceptions] (
    [ExceptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [OriginalDate] datetime NULL,
    [OccurrenceDate] datetime NULL,
    [StartTime] datetime NULL,
    [Duration] int NULL,
    [IsDeleted] bit NULL,
    [AvailabilityID] int NULL
)
GO

CREATE TABLE [dbo].[StaffBudgetRow] (
    [BudgetID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BeginDate] datetime NULL,
    [BillableHours] float NULL,
    [Cost] float NULL,
    [EmployeeID] int NULL,
    [EndDate] datetime NULL,
    [Hours] float NULL
)
GO

CREATE TABLE [dbo].[tblADMapping] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EmployeeID] int NOT NULL DEFAULT 0,
    [SID] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblAltContacts] (
    [fldAltContactID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowInFormLetters] bit NULL,
    [CreatedBy] int NULL,
    [CreatedDate] datetime NULL,
    [fldAddressLine1] nvarchar(255) NULL,
    [fldAddressLine2] nvarchar(255) NULL,
    [fldAddressLine3] nvarchar(255) NULL,
    [fldAltContactDOB] datetime NULL,
    [fldAltSalutation] nvarchar(50) NULL,
    [fldCity] nvarchar(50) NULL,
    [fldContactID] int NULL,
    [fldCountry] nvarchar(50) NULL,
    [fldCustom1] nvarchar(50) NULL,
    [fldCustom2] nvarchar(50) NULL,
    [fldCustom3] nvarchar(50) NULL,
    [fldCustom4] nvarchar(50) NULL,
    [fldCustom5] nvarchar(50) NULL,
    [fldEmailAddress] nvarchar(255) NULL,
    [fldFax] nvarchar(50) NULL,
    [fldFirstName] nvarchar(255) NULL,
    [fldHomePhone] nvarchar(50) NULL,
    [fldLastName] nvarchar(255) NULL,
    [fldLocation] nvarchar(255) NULL,
    [fldMobile] nvarchar(50) NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldPager] nvarchar(50) NULL,
    [fldProfession] nvarchar(255) NULL,
    [fldStateID] int NULL,
    [fldTitle] nvarchar(255) NULL,
    [fldWorkExt] nvarchar(50) NULL,
    [fldWorkPhone] nvarchar(50) NULL,
    [fldZip] nvarchar(50) NULL,
    [LacerteRelationshipNumber] int NULL,
    [ProfessionID] int NULL,
    [SortOrder] float NULL,
    [SyncToLacerte] bit NULL
)
GO

CREATE TABLE [dbo].[tblAPXMerchantBankAccount] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [MerchantId] nvarchar(max) NULL,
    [MerchantBankAccountId] nvarchar(max) NULL,
    [LastUpdatedDate] datetime NOT NULL DEFAULT GETDATE(),
    [CompanyID] int NOT NULL DEFAULT 0,
    [Token] nvarchar(max) NULL,
    [AccountType] int NULL
)
GO

CREATE TABLE [dbo].[tblAPXPayment] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PaymentMethodID] nvarchar(50) NULL,
    [PaymentType] nvarchar(50) NULL,
    [FourDigitNum] nvarchar(10) NULL,
    [ExpirationDate] nvarchar(10) NULL,
    [AccountName] nvarchar(255) NULL,
    [IsDefault] bit NOT NULL DEFAULT 0,
    [PayerID] nvarchar(20) NULL,
    [PortalID] int NULL,
    [Portal2ID] int NULL,
    [IsCreditCard] bit NULL
)
GO

CREATE TABLE [dbo].[tblAPXRecurringPaymentSchedule] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Description] nvarchar(max) NULL,
    [ContactID] int NOT NULL DEFAULT 0,
    [StartDate] datetime NOT NULL DEFAULT GETDATE(),
    [PaymentAmount] money NULL,
    [TotalAmount] money NULL,
    [RecurrencePattern] int NOT NULL DEFAULT 0,
    [EndDate] datetime NULL,
    [NumberOfPayments] int NULL,
    [DayOfWeek] int NULL,
    [IsPayOnLastDayOfMonth] bit NULL,
    [DayOfMonth] int NULL,
    [Month] int NULL,
    [APXScheduleIdentifier] nvarchar(max) NULL,
    [Suspended] bit NULL,
    [ExpireDate] datetime NULL,
    [Expired] bit NULL,
    [NextPaymentDate] datetime NULL,
    [SelectedPaymentMethodID] nvarchar(max) NULL,
    [SelectedPayerID] nvarchar(max) NULL,
    [SelectedMerchantProfileID] nvarchar(max) NULL,
    [SelectedMerchantID] nvarchar(max) NULL,
    [StaffNotificationEmail] nvarchar(max) NULL,
    [Completed] bit NULL,
    [NumberOfSuccessfulPayments] int NULL,
    [TotalCharged] money NULL,
    [SuspensionPending] bit NULL,
    [Failing] bit NULL,
    [Failed] bit NULL,
    [Migrated] bit NULL,
    [FailedMigration] bit NULL,
    [FailedMigrationMessage] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblAutoReminderIntervals] (
    [fldAutoReminderID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCompanyID] int NOT NULL DEFAULT 0,
    [fldFirstEnabled] bit NOT NULL DEFAULT 0,
    [fldFirstAmount] float NOT NULL DEFAULT 0,
    [fldFirstIntervalType] nvarchar(10) NULL,
    [fldSecondEnabled] bit NOT NULL DEFAULT 0,
    [fldSecondAmount] float NOT NULL DEFAULT 0,
    [fldSecondIntervalType] nvarchar(10) NULL,
    [fldThirdEnabled] bit NOT NULL DEFAULT 0,
    [fldThirdAmount] float NOT NULL DEFAULT 0,
    [fldThirdIntervalType] nvarchar(10) NULL,
    [fldTextEnabled] bit NOT NULL DEFAULT 0,
    [fldTextAmount] float NOT NULL DEFAULT 0,
    [fldTextIntervalType] nvarchar(10) NULL,
    [fldTextTemplate] nvarchar(300) NULL,
    [fldTextOptionID] int NOT NULL DEFAULT 0,
    [fldTextCustom] nvarchar(300) NULL,
    [fldEventTypeID] int NULL
)
GO

CREATE TABLE [dbo].[tblAvailability] (
    [fldAvailabilityID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldAvailable] bit NULL,
    [fldBegin] datetime NULL,
    [fldBeginDate] datetime NULL,
    [fldBeginTime] datetime NULL,
    [fldCategoryID] int NULL,
    [fldCategoryTypeID] int NULL,
    [fldDayOfWeek] int NULL,
    [fldDuration] float NULL,
    [fldEnd] datetime NULL,
    [fldEndDate] datetime NULL,
    [fldEndTime] datetime NULL,
    [fldEntityID] int NULL,
    [fldEntityTypeID] int NULL,
    [fldGradeID] int NULL,
    [fldRequired] bit NULL,
    [fldStrength] real NULL
)
GO

CREATE TABLE [dbo].[tblCalls] (
    [fldCallID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [IsCalendarReminder] bit NULL,
    [ShowOnCalendar] bit NULL,
    [fldActualHours] float NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldBudgetHours] float NULL,
    [fldCallActivityUnit] int NULL,
    [fldCallActivityValue] int NULL,
    [fldCallCompletedStaffID] int NULL,
    [fldCallDate] datetime NULL,
    [fldCallDateCompleted] datetime NULL,
    [fldCallDueDate] datetime NULL,
    [fldCallEditedDateTime] datetime NULL,
    [fldCallEditedStaffID] int NULL,
    [fldCallOutGoing] bit NULL,
    [fldCallPopup] bit NULL,
    [fldCallProjectID] int NULL,
    [fldCallReminderDateTime] datetime NULL,
    [fldCallReminderUnit] int NULL,
    [fldCallReminderValue] int NULL,
    [fldCallResults] nvarchar(max) NULL,
    [fldCallTaker] int NULL,
    [fldCallTime] datetime NULL,
    [fldCameToSeeYou] bit NULL,
    [fldCompleted] bit NULL,
    [fldCompletedTime] datetime NULL,
    [fldContactID] int NULL,
    [fldCreatedByID] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldCreatedTime] datetime NULL,
    [fldEventID] int NULL,
    [fldEventTypeID] int NULL,
    [fldFor] int NULL,
    [fldFrom] nvarchar(max) NULL,
    [fldHistoryID] int NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldOutlookDirty] bit NULL,
    [fldOutlookEntryID] nvarchar(max) NULL,
    [fldOutlookLastModified] datetime NULL,
    [fldPhoneNumber] nvarchar(255) NULL,
    [fldPleaseCall] bit NULL,
    [fldPleaseCallBack] bit NULL,
    [fldPriority] int NULL,
    [fldReturnedYourCall] bit NULL,
    [fldScheduleSource] int NULL,
    [fldScheduleSourceID] int NULL,
    [fldSentToTimeCard] bit NULL,
    [fldStartTime] datetime NULL,
    [fldStopTime] datetime NULL,
    [fldSubject] nvarchar(max) NULL,
    [fldTaskList] bit NULL,
    [fldTelephoned] bit NULL,
    [fldWantsToSeeYou] bit NULL,
    [fldWillCallAgain] bit NULL
)
GO

CREATE TABLE [dbo].[tblClientParagraphs] (
    [fldClientParagraphID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblCompaniesToInvoice] (
    [fldCompaniesToInvoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldBillingContactID] int NULL,
    [fldEmployeeID] int NULL,
    [fldProjectID] int NULL
)
GO

CREATE TABLE [dbo].[tblContactCreateQueue] (
    [fldCreateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldContactTypeID] int NULL,
    [fldCompanyName] nvarchar(60) NULL,
    [fldFirstName] nvarchar(15) NULL,
    [fldLastName] nvarchar(15) NULL,
    [fldWorkPhone] nvarchar(30) NULL,
    [fldEmailAddress] nvarchar(255) NULL,
    [fldEntityTypeID] int NULL,
    [fldSpouseFirstName] nvarchar(255) NULL,
    [fldSpouseLastName] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[tblContacts] (
    [fldContactID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [APXPayerID] nvarchar(max) NULL,
    [APXSurchargeAlwaysAsk] bit NULL,
    [APXSurchargeClient] bit NULL,
    [fldAccountNumber] nvarchar(50) NULL,
    [fldAddressLine1] nvarchar(45) NULL,
    [fldAddressLine2] nvarchar(45) NULL,
    [fldAddressLine3] nvarchar(255) NULL,
    [fldAssignedEmpID] int NULL,
    [fldBillingContactID] int NULL,
    [fldBillingManagerID] int NULL,
    [fldBillingTierID] int NULL,
    [fldCity] nvarchar(50) NULL,
    [fldClientSince] datetime NULL,
    [fldCompanyID] int NULL,
    [fldCompanyName] nvarchar(60) NULL,
    [fldContactMiddleInitial] nvarchar(50) NULL,
    [fldContactTypeID] int NULL,
    [fldContactWorkAddress] nvarchar(255) NULL,
    [fldCountry] nvarchar(50) NULL,
    [fldCreatedBy] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldCurrent] bit NULL,
    [fldCustom1] nvarchar(50) NULL,
    [fldCustom2] nvarchar(50) NULL,
    [fldCustom3] nvarchar(50) NULL,
    [fldCustom4] nvarchar(50) NULL,
    [fldCustom5] nvarchar(50) NULL,
    [fldCustomerNumber] nvarchar(50) NULL,
    [fldCustServPhone] nvarchar(50) NULL,
    [fldDOB] datetime NULL,
    [fldDOI] datetime NULL,
    [fldEDDNumber] nvarchar(50) NULL,
    [fldEmailAddress] nvarchar(255) NULL,
    [fldEntityTypeID] int NULL,
    [fldExchangeExternalID] nvarchar(max) NULL,
    [fldExtraPhone1] nvarchar(50) NULL,
    [fldExtraPhone1Desc] nvarchar(255) NULL,
    [fldExtraPhone2] nvarchar(50) NULL,
    [fldExtraPhone2Desc] nvarchar(255) NULL,
    [fldFaxPhone] nvarchar(50) NULL,
    [fldFEIN] nvarchar(60) NULL,
    [fldFirstName] nvarchar(50) NULL,
    [fldFYEnding] datetime NULL,
    [fldHomePhone] nvarchar(50) NULL,
    [fldIndustryID] int NULL,
    [fldIntPhone] nvarchar(50) NULL,
    [fldInvoiceBalanceDueDescSource] int NULL,
    [fldInvoiceBillingAddress] nvarchar(255) NULL,
    [fldInvoiceBillingAddressSource] int NULL,
    [fldInvoiceClosingSource] int NULL,
    [fldinvoiceDefaultBalanceDueDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultClosingParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultDescParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultDiscountDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultEmailFormat] int NULL,
    [fldInvoiceDefaultEmailSource] int NULL,
    [fldInvoiceDefaultHeaderParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultIncludeExpense] bit NULL,
    [fldInvoiceDefaultIncludeExpenseNotes] bit NULL,
    [fldInvoiceDefaultIncludeExpenseNotesSource] int NULL,
    [fldInvoiceDefaultLevelofDetail] int NULL,
    [fldInvoiceDefaultLongWorkCodes] bit NULL,
    [fldInvoiceDefaultPaymentDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultPrevBalanceDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultPrintAging] bit NULL,
    [fldInvoiceDefaultPrintColumns] bit NULL,
    [fldInvoiceDefaultPrintHours] bit NULL,
    [fldInvoiceDefaultPrintPrevBalancePayment] bit NULL,
    [fldInvoiceDefaultPrintRates] bit NULL,
    [fldInvoiceDefaultShowSubtotal] bit NULL,
    [fldInvoiceDefaultToBeEmailed] bit NULL,
    [fldInvoiceDefaultToBePrinted] bit NULL,
    [fldInvoiceDefaultTotalLineDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultTotalLineDescExp] nvarchar(50) NULL,
    [fldInvoiceDefaultTypeNew] int NULL,
    [fldInvoiceDefaultUseClosing] bit NULL,
    [fldInvoiceDefaultUseHeader] bit NULL,
    [fldInvoiceDefaultUseLetterHead] bit NULL,
    [fldInvoiceDefaultUseLetterheadGraphic] bit NULL,
    [fldinvoiceDefaultZeroAmountDesc] nvarchar(255) NULL,
    [fldInvoiceDescSource] int NULL,
    [fldinvoiceDiscountDescSource] int NULL,
    [fldInvoiceHeaderSource] int NULL,
    [fldInvoiceIncludeExpenseSource] int NULL,
    [fldInvoiceInlineExpenses] bit NULL,
    [fldInvoiceInlineExpensesSource] int NULL,
    [fldInvoiceLongWorkCodesSource] int NULL,
    [fldInvoicePaymentDescSource] int NULL,
    [fldInvoicePrevBalanceDescSource] int NULL,
    [fldInvoicePrintAgingSource] int NULL,
    [fldInvoicePrintAmounts] bit NULL,
    [fldInvoicePrintAmountsSource] int NULL,
    [fldInvoicePrintColumnsSource] int NULL,
    [fldInvoicePrintHoursSource] int NULL,
    [fldInvoicePrintInvoiceNumberSource] int NULL,
    [fldInvoicePrintPrevBalancePaymentSource] int NULL,
    [fldInvoicePrintRatesSource] int NULL,
    [fldInvoicePrintTimeCardNotes] bit NULL,
    [fldInvoicePrintTimeCardNotesSource] int NULL,
    [fldInvoicePrintWorkCodes] bit NULL,
    [fldInvoicePrintWorkCodesSource] int NULL,
    [fldInvoiceShowSubtotalSource] int NULL,
    [fldInvoiceToBePrintedSource] int NULL,
    [fldInvoiceTotalLineDescExpSource] int NULL,
    [fldInvoiceTotalLineDescSource] int NULL,
    [fldInvoiceTypeSource] int NULL,
    [fldInvoiceUseClosingSource] int NULL,
    [fldInvoiceUseHeaderSource] int NULL,
    [fldInvoiceUseLetterheadGraphicSource] int NULL,
    [fldInvoiceUseLetterheadSource] int NULL,
    [fldInvoiceZeroAmountDescSource] int NULL,
    [fldLastName] nvarchar(50) NULL,
    [fldLateChargeDescription] nvarchar(max) NULL,
    [fldLateChargeDescriptionSource] int NULL,
    [fldLateChargeEnable] bit NULL,
    [fldLateChargeEnableSource] int NULL,
    [fldLateChargeFlatFee] float NULL,
    [fldLateChargeInterestRate] float NULL,
    [fldLateChargeType] int NULL,
    [fldLateChargeTypeSource] int NULL,
    [fldMainExtension] nvarchar(50) NULL,
    [fldMainPhone] nvarchar(50) NULL,
    [fldMobilePhone] nvarchar(50) NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldOfficeID] int NULL,
    [fldOwnerID] int NULL,
    [fldPager] nvarchar(50) NULL,
    [fldPrintAs] nvarchar(60) NULL,
    [fldPrintInvoiceNumber] bit NULL,
    [fldProductLine1ID] int NULL,
    [fldProductLine2ID] int NULL,
    [fldProductLine3ID] int NULL,
    [fldProfessionID] int NULL,
    [fldQBHide] bit NULL,
    [fldQBID] nvarchar(255) NULL,
    [fldReferredBy] int NULL,
    [fldSalesPhone] nvarchar(50) NULL,
    [fldSalutation] nvarchar(50) NULL,
    [fldSendDemo] bit NULL,
    [fldSocialSecurityNum] nvarchar(50) NULL,
    [fldSpeedDial] nvarchar(50) NULL,
    [fldSpouseID] int NULL,
    [fldState] int NULL,
    [fldStateBoardNumber] nvarchar(50) NULL,
    [fldStateID] nvarchar(50) NULL,
    [fldSyncEmployeeID] int NULL,
    [fldSyncToOutlook] bit NULL,
    [fldSyncToQuickBooks] bit NULL,
    [fldTaxLabel] bit NULL,
    [fldTaxPrepFee] float NULL,
    [fldTaxRegionID] int NULL,
    [fldTechSupportPhone] nvarchar(50) NULL,
    [fldTitle] nvarchar(255) NULL,
    [fldUD1Label] bit NULL,
    [fldUD2Label] bit NULL,
    [fldUD3Label] bit NULL,
    [fldUD4Label] bit NULL,
    [fldUD5Label] bit NULL,
    [fldUD6Label] bit NULL,
    [fldUD7Label] bit NULL,
    [fldUD8Label] bit NULL,
    [fldWebAddress] nvarchar(max) NULL,
    [fldWorkExtension] nvarchar(50) NULL,
    [fldWorkPhone] nvarchar(50) NULL,
    [fldZipCode] nvarchar(50) NULL,
    [LacerteID] nvarchar(255) NULL,
    [PaymentCouponLocation] int NULL,
    [PaymentCouponLocationSource] int NULL,
    [TaxEntityID] int NULL,
    [UniqueID] int NULL,
    [fldContactBankAddress] nvarchar(255) NULL,
    [fldContactBankBranch] nvarchar(255) NULL,
    [fldContactBankCity] nvarchar(255) NULL,
    [fldContactBankExt] nvarchar(255) NULL,
    [fldContactBankFax] nvarchar(255) NULL,
    [fldContactBankName] nvarchar(255) NULL,
    [fldContactBankPhone] nvarchar(255) NULL,
    [fldContactBankStateID] int NULL,
    [fldContactBankZipCode] int NULL,
    [fldContactEmployer] nvarchar(255) NULL,
    [fldContactExperience] nvarchar(255) NULL,
    [fldContactObjective] nvarchar(255) NULL,
    [fldContactWorkCity] nvarchar(255) NULL,
    [fldContactWorkSuite] nvarchar(255) NULL,
    [fldContactWorkStateID] int NULL,
    [fldContactWorkZipCode] int NULL,
    [fldContactIncome] money NULL,
    [fldContactJointIncome] money NULL,
    [fldContactLifeInsurance] money NULL,
    [fldContactLiquidAssets] money NULL,
    [fldContactNetWorth] money NULL,
    [fldContactSpouseIncome] money NULL,
    [fldContactTaxBracket] float NULL,
    [fldContactSpouseTaxBracket] float NULL,
    [fldDriverLicense] nvarchar(255) NULL,
    [fldDriverLicenseIssuingEntity] nvarchar(255) NULL,
    [fldDriverLicenseExpDate] datetime NULL,
    [fldDriverLicenseIssueDate] datetime NULL,
    [fldGreenCard] nvarchar(255) NULL,
    [fldGreenCardIssuingEntity] nvarchar(255) NULL,
    [fldGreenCardExpDate] datetime NULL,
    [fldGreenCardIssueDate] datetime NULL,
    [fldPassport] nvarchar(255) NULL,
    [fldPassportIssuingEntity] nvarchar(255) NULL,
    [fldPassportExpDate] datetime NULL,
    [fldPassportIssueDate] datetime NULL,
    [fldBillToContactID] int NULL,
    [fldBillingRateTierID] int NULL,
    [fldCountryID] int NULL,
    [fldOrganizerLabel] bit NULL,
    [fldPayrollLabel] bit NULL,
    [fldSalesTaxReturnLabel] bit NULL,
    [fldEstimateLabel] bit NULL,
    [fldAccountingLabel] bit NULL,
    [fldPersonalLabel] bit NULL,
    [fldMarketingLabel] bit NULL
)
GO

CREATE TABLE [dbo].[tblContactUpdateQueue] (
    [fldUpdateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [fldCompanyName] nvarchar(60) NULL,
    [fldPrintAs] nvarchar(60) NULL,
    [fldAddressLine1] nvarchar(45) NULL,
    [fldAddressLine2] nvarchar(45) NULL,
    [fldAddressLine3] nvarchar(50) NULL,
    [fldCity] nvarchar(50) NULL,
    [fldState] int NULL,
    [fldZipCode] nvarchar(max) NULL,
    [fldCountry] nvarchar(50) NULL,
    [fldSalutation] nvarchar(50) NULL,
    [fldEmailAddress] nvarchar(255) NULL,
    [fldWebAddress] nvarchar(max) NULL,
    [fldTwitterPageLink] nvarchar(255) NULL,
    [fldFacebookPageLink] nvarchar(255) NULL,
    [fldLinkedInPageLink] nvarchar(255) NULL,
    [fldFirstName] nvarchar(15) NULL,
    [fldLastName] nvarchar(15) NULL,
    [fldTitle] nvarchar(25) NULL,
    [fldWorkPhone] nvarchar(30) NULL,
    [fldHomePhone] nvarchar(30) NULL,
    [fldFaxPhone] nvarchar(30) NULL,
    [fldMobilePhone] nvarchar(30) NULL,
    [fldExtraPhone1] nvarchar(30) NULL,
    [fldIntPhone] nvarchar(50) NULL,
    [fldCustom1] nvarchar(50) NULL,
    [fldCustom2] nvarchar(50) NULL,
    [fldCustom3] nvarchar(50) NULL,
    [fldCustom4] nvarchar(50) NULL,
    [fldCustom5] nvarchar(50) NULL,
    [fldProfessionID] int NULL,
    [fldDOI] datetime NULL,
    [fldFYEnding] datetime NULL,
    [fldFEIN] nvarchar(60) NULL,
    [fldStateID] nvarchar(17) NULL,
    [fldDOB] datetime NULL,
    [fldEDDNumber] nvarchar(50) NULL,
    [fldStateBoardNumber] nvarchar(50) NULL,
    [fldIndustryID] int NULL,
    [fldProductLine1ID] int NULL,
    [fldProductLine2ID] int NULL,
    [fldProductLine3ID] int NULL,
    [fldCustServPhone] nvarchar(30) NULL,
    [fldTechSupportPhone] nvarchar(30) NULL,
    [fldExtraPhone2] nvarchar(30) NULL,
    [fldExtraPhone2Desc] nvarchar(50) NULL,
    [fldTaxRegionID] int NULL,
    [fldOfficeID] int NULL
)
GO

CREATE TABLE [dbo].[tblCurrentEvents] (
    [fldEventID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldActivityListDate] datetime NULL,
    [fldBudgetHours] float NULL,
    [fldCompanyName] nvarchar(255) NULL,
    [fldCompletedFromActivityList] bit NULL,
    [fldContactID] int NULL,
    [fldDate] datetime NULL,
    [fldDesc] nvarchar(max) NULL,
    [fldDismissed] bit NULL,
    [fldDisplayBalloonInEventManager] bit NULL,
    [fldDone] bit NULL,
    [fldEmployeeID] int NULL,
    [fldEntryID] nvarchar(max) NULL,
    [fldEstimateQuarter] int NULL,
    [fldEventFrom] nvarchar(max) NULL,
    [fldEventNotes] nvarchar(max) NULL,
    [fldEventTypeID] int NULL,
    [fldID] int NULL,
    [fldPopupOption] int NULL,
    [fldPopupSnoozeInterval] int NULL,
    [fldPopupSnoozeUnits] int NULL,
    [fldPriority] int NULL,
    [fldReminderDate] datetime NULL,
    [fldTime] datetime NULL,
    [fldUnread] bit NULL,
    [fldCreatedDate] datetime NULL
)
GO

CREATE TABLE [dbo].[tblDBVersion] (
    [fldVersionUpdateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldVersion] float NULL,
    [fldDate] datetime NULL,
    [fldProgramVersion] nvarchar(16) NULL
)
GO

CREATE TABLE [dbo].[tblDeletedContactsLog] (
    [LogID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ContactID] int NULL,
    [ContactName] nvarchar(255) NULL,
    [DeletedBy] nvarchar(50) NULL,
    [DeletedByID] int NULL,
    [DeletedDate] datetime NULL,
    [fldComputerID] int NULL,
    [fldComputerLoginNameID] int NULL
)
GO

CREATE TABLE [dbo].[tblDeposit] (
    [fldDepositID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BankID] int NULL,
    [fldDepositDate] datetime NULL
)
GO

CREATE TABLE [dbo].[tblDepositPayment] (
    [fldDepositPaymentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldDPDepositID] int NULL,
    [fldDPPaymentID] int NULL
)
GO

CREATE TABLE [dbo].[tblDocumentEventRelationship] (
    [fldDocRelationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldDocumentID] int NULL,
    [fldEventDesc] nvarchar(max) NULL,
    [fldEventID] int NULL,
    [fldEventTypeID] int NULL
)
GO

CREATE TABLE [dbo].[tblDocumentHistory] (
    [fldDocumentHistoryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldDateTime] datetime NULL,
    [fldDocumentID] int NULL,
    [fldEmployeeID] int NULL,
    [fldType] int NULL
)
GO

CREATE TABLE [dbo].[tblDocumentImage] (
    [fldDocumentImageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblDocumentReviews] (
    [fldDocumentReviewID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActualDollars] float NULL,
    [ActualHours] float NULL,
    [BudgetDollars] float NULL,
    [BudgetHours] float NULL,
    [fldActivityListOn] bit NULL,
    [fldActivityListUnit] int NULL,
    [fldActivityListValue] int NULL,
    [fldCompleted] bit NULL,
    [fldDate] datetime NULL,
    [fldDocumentID] int NULL,
    [fldEmployeeID] int NULL,
    [fldFrom] nvarchar(max) NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldPopupOn] bit NULL,
    [fldPopupUnit] int NULL,
    [fldPopupValue] int NULL,
    [fldPriority] int NULL,
    [fldSentToTimeCard] bit NULL,
    [fldSubject] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblDocuments] (
    [fldDocumentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Portal2ID] int NULL,
    [UploadDate] datetime NULL,
    [fldDocumentAccessedDate] datetime NULL,
    [fldDocumentActionDate] datetime NULL,
    [fldDocumentArchiveDate] datetime NULL,
    [fldDocumentAssignedStaffID] int NULL,
    [fldDocumentAssignmentID] int NULL,
    [fldDocumentCompanyID] int NULL,
    [fldDocumentDate] datetime NULL,
    [fldDocumentDeliveryID] int NULL,
    [fldDocumentFileExtension] nvarchar(255) NULL,
    [fldDocumentFileName] nvarchar(max) NULL,
    [fldDocumentFileType] nvarchar(255) NULL,
    [fldDocumentFileTypeID] int NULL,
    [fldDocumentHasAttachment] bit NULL,
    [fldDocumentModifiedDate] datetime NULL,
    [fldDocumentNote] nvarchar(max) NULL,
    [fldDocumentPath] nvarchar(max) NULL,
    [fldDocumentPrivate] bit NULL,
    [fldDocumentPrivateList] nvarchar(max) NULL,
    [fldDocumentProjectID] int NULL,
    [fldDocumentScanPath] nvarchar(max) NULL,
    [fldDocumentStaffID] int NULL,
    [fldDocumentYear] int NULL,
    [fldOutlookEntryID] nvarchar(max) NULL,
    [fldSentToTimeCard] bit NULL,
    [PortalID] int NULL,
    [fldIsDeleted] bit NOT NULL DEFAULT 0,
    [fldHidden] bit NOT NULL DEFAULT 0,
    [fldDestructionDate] datetime NULL
)
GO

CREATE TABLE [dbo].[tblEmailLog] (
    [fldEmailLogID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldScheduleID] int NOT NULL DEFAULT 0,
    [fldDateSent] datetime NOT NULL DEFAULT GETDATE(),
    [fldSentByEmployeeID] int NOT NULL DEFAULT 0,
    [fldAutoReminderNum] int NOT NULL DEFAULT 0,
    [fldEmailData] nvarchar(max) NULL,
    [fldEmailFrom] nvarchar(max) NULL,
    [fldEmailTo] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblEmailTemplates] (
    [fldTemplateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldTemplateName] nvarchar(max) NULL,
    [fldTemplateType] int NULL,
    [fldEmailSubject] nvarchar(max) NULL,
    [fldEmailBody] nvarchar(max) NULL,
    [fldEmailClosing] nvarchar(max) NULL,
    [fldOfficeID] int NULL,
    [fldStandardTemplateID] int NULL,
    [EmailSubjectHTML] nvarchar(max) NULL,
    [EmailBodyHTML] nvarchar(max) NULL,
    [EmailClosingHTML] nvarchar(max) NULL,
    [EmailAttachmentStrings] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblEmployeeBillingRates] (
    [fldBillingRateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldBillingRateAmount] money NULL,
    [fldBillingRateEmployeeID] int NULL,
    [fldBillingRateTier1Amount] money NULL,
    [fldBillingRateTier2Amount] money NULL,
    [fldBillingRateWorkCodeID] int NULL,
    [fldStaffRate] money NULL
)
GO

CREATE TABLE [dbo].[tblEmployeeDeptRelationships] (
    [fldID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldEmployeeID] int NOT NULL DEFAULT 0,
    [fldDepartmentID] int NOT NULL DEFAULT 0
)
GO

CREATE TABLE [dbo].[tblEmployeePayHistory] (
    [fldHistoryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldHistoryDate] datetime NULL,
    [fldHistoryEmployeeID] int NULL,
    [fldHistoryEmployeePay] float NULL,
    [fldHistoryNote] nvarchar(max) NULL,
    [fldHistoryTitle] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[tblEmployeeReview] (
    [fldEmployeeReviewID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ConclusionRatingID] int NULL,
    [fldEmployeeReviewDate] datetime NULL,
    [fldEmployeeReviewEmpID] int NULL,
    [fldEmployeeReviewerID] int NULL,
    [fldEmployeeReviewGrade] nvarchar(50) NULL,
    [fldEmployeeReviewNote] nvarchar(max) NULL,
    [fldEmployeeReviewOrganization] nvarchar(50) NULL,
    [fldEmployeeReviewOther] nvarchar(50) NULL,
    [fldEmployeeReviewPerformance] nvarchar(50) NULL,
    [fldEmployeeReviewPeriod] nvarchar(50) NULL,
    [fldEmployeeReviewProductivity] nvarchar(50) NULL,
    [fldEmployeeReviewSkills] nvarchar(50) NULL,
    [OrganizationRatingID] int NULL,
    [PerformanceRatingID] int NULL,
    [ProductivityRatingID] int NULL,
    [SkillsRatingID] int NULL
)
GO

CREATE TABLE [dbo].[tblEmployees] (
    [fldEmployeeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowNoteToTC] bit NULL,
    [BudgetSystem] bit NULL,
    [BudgetUpdate] bit NULL,
    [DashboardNote] nvarchar(max) NULL,
    [DocumentRemove] bit NULL,
    [EmailReminderScheduleTypes] nvarchar(max) NULL,
    [EnableLacerteSync] bit NULL,
    [FirstInitialLastName] nvarchar(255) NULL,
    [fldActivityListManager] bit NULL,
    [fldAddressLine1] nvarchar(255) NULL,
    [fldAddressLine2] nvarchar(255) NULL,
    [fldAdmin] bit NULL,
    [fldAllowAdd] bit NULL,
    [fldAllowCallToTC] bit NULL,
    [fldAllowDel] bit NULL,
    [fldAllowEdit] bit NULL,
    [fldAllowPrivateContacts] bit NULL,
    [fldAllowProjectToTC] bit NULL,
    [fldAllowProjNoteToTC] bit NULL,
    [fldAllowReviewToTC] bit NULL,
    [fldAllowScheduleToTC] bit NULL,
    [fldAllowStatusToTC] bit NULL,
    [fldAllowToDoToTC] bit NULL,
    [fldAltAdd] bit NULL,
    [fldAltDel] bit NULL,
    [fldAltEdit] bit NULL,
    [fldAlwaysConnectToQuickBooks] bit NULL,
    [fldAppointmentManager] bit NULL,
    [fldAttorney] bit NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldBeginningBalance] money NULL,
    [fldBillingInvoicing] bit NULL,
    [fldBillingInvoicingReadOnly] bit NULL,
    [fldBillingManager] bit NULL,
    [fldBillingReceivables] bit NULL,
    [fldBillingReports] bit NULL,
    [fldBillingWIP] bit NULL,
    [fldBirthdate] datetime NULL,
    [fldCallsAdd] bit NULL,
    [fldCallsDel] bit NULL,
    [fldCallsEdit] bit NULL,
    [fldCallsHistory] bit NULL,
    [fldCallsTimeCard] bit NULL,
    [fldCallsTransfer] bit NULL,
    [fldCity] nvarchar(50) NULL,
    [fldCompanyID] int NULL,
    [fldComputerName] nvarchar(255) NULL,
    [fldContactAdd] bit NULL,
    [fldContactClientServices] bit NULL,
    [fldContactDel] bit NULL,
    [fldContactEdit] bit NULL,
    [fldContactFinancialInfo] bit NULL,
    [fldContactManager] bit NULL,
    [fldContactReports] bit NULL,
    [fldCreatedDate] datetime NULL,
    [fldCurrent] bit NULL,
    [fldCurrentlyLoggedIn] bit NULL,
    [fldDateLastEmployed] datetime NULL,
    [fldDefaultApptWorkCodeID] int NULL,
    [fldDefaultCallWorkCodeID] int NULL,
    [fldDefaultTab] int NULL,
    [fldDefaultToDoWorkCodeID] int NULL,
    [fldDisplayBalloonsForNewEvents] bit NULL,
    [fldDocumentAdd] bit NULL,
    [fldDocumentCopyFile] bit NULL,
    [fldDocumentCreate] bit NULL,
    [fldDocumentDelete] bit NULL,
    [fldDocumentDetails] bit NULL,
    [fldDocumentEmail] bit NULL,
    [fldDocumentManager] bit NULL,
    [fldDocumentPostStatus] bit NULL,
    [fldDocumentReports] bit NULL,
    [fldDocumentReviewManager] bit NULL,
    [fldDocumentTimeCard] bit NULL,
    [fldEmailAddress] nvarchar(255) NULL,
    [fldEmployeeBurden] money NULL,
    [fldEmployeeHireDate] datetime NULL,
    [fldEmployeeLastReview] datetime NULL,
    [fldEmployeeNotes] nvarchar(max) NULL,
    [fldEmployeeSpouseName] nvarchar(255) NULL,
    [fldEmployeeSpouseWorkPhone] nvarchar(50) NULL,
    [fldEmployeeWCDefaultID] int NULL,
    [fldEmpPopupCall] bit NULL,
    [fldEmpPopupEmail] bit NULL,
    [fldEmpPopupEstimate] bit NULL,
    [fldEmpPopupProject] bit NULL,
    [fldEmpPopupReview] bit NULL,
    [fldEmpPopupSched] bit NULL,
    [fldEmpPopupStatus] bit NULL,
    [fldEmpPopupTodo] bit NULL,
    [fldESignatureFormLetterRequests] bit NULL,
    [fldESignatureRequests] bit NULL,
    [fldExchangeAuthStatus] int NULL,
    [fldExchangeCalendarSettings] nvarchar(max) NULL,
    [fldExchangeContactLastSyncDate] datetime NULL,
    [fldExchangeContactSettings] xml NULL,
    [fldExchangeContactSyncWatermark] nvarchar(max) NULL,
    [fldExchangeMailSettings] nvarchar(max) NULL,
    [fldExchangeServerURL] nvarchar(max) NULL,
    [fldExchangeTaskSettings] nvarchar(max) NULL,
    [fldExchangeUserLogin] nvarchar(255) NULL,
    [fldExchangeUserOAuthExpirationDate] datetime NULL,
    [fldExchangeUserOAuthToken] nvarchar(max) NULL,
    [fldExchangeUserPassword] nvarchar(max) NULL,
    [fldExchangeUserUniqueID] nvarchar(max) NULL,
    [fldFax] nvarchar(50) NULL,
    [fldFirstName] nvarchar(255) NULL,
    [fldHomePhone] nvarchar(50) NULL,
    [fldImagerAutoSize] int NULL,
    [fldImagerHeight] int NULL,
    [fldImagerShowToolbar] bit NULL,
    [fldImagerWidth] int NULL,
    [fldInitials] nvarchar(50) NULL,
    [fldIPAddress] nvarchar(255) NULL,
    [fldIsSalary] bit NULL,
    [fldLastName] nvarchar(255) NULL,
    [fldLinkAdd] bit NULL,
    [fldLinkDel] bit NULL,
    [fldLoginAutomatically] bit NULL,
    [fldLoginName] nvarchar(255) NULL,
    [fldMiddleInitial] nvarchar(50) NULL,
    [fldMobileAccess] bit NULL,
    [fldMobilePhone] nvarchar(50) NULL,
    [fldModifiedDate] datetime NULL,
    [fldNotesAdd] bit NULL,
    [fldNotesDel] bit NULL,
    [fldNotesEdit] bit NULL,
    [fldNotesHistory] bit NULL,
    [fldNotesTimeCard] bit NULL,
    [fldOfficer] bit NULL,
    [fldOutlookSyncAutoEnabled] bit NULL,
    [fldOutlookSyncCalls] bit NULL,
    [fldOutlookSyncCallsCompleted] bit NULL,
    [fldOutlookSyncCategories] bit NULL,
    [fldOutlookSyncContacts] bit NULL,
    [fldOutlookSyncContactsAccountManager] bit NULL,
    [fldOutlookSyncEmail] bit NULL,
    [fldOutlookSyncFrom] bit NULL,
    [fldOutlookSyncInterval] int NULL,
    [fldOutlookSyncSchedule] bit NULL,
    [fldOutlookSyncScheduleCompleted] bit NULL,
    [fldOutlookSyncTo] bit NULL,
    [fldOutlookSyncToDos] bit NULL,
    [fldOutlookSyncToDosCompleted] bit NULL,
    [fldOwner] bit NULL,
    [fldPager] nvarchar(50) NULL,
    [fldPalmPilotAccountManagerFlag] bit NULL,
    [fldPassword] nvarchar(max) NULL,
    [fldPersonalAdd] bit NULL,
    [fldPersonalDel] bit NULL,
    [fldPersonalEdit] bit NULL,
    [fldPhoneExt] int NULL,
    [fldPortalManager] bit NULL,
    [fldPortalUpdateContacts] bit NULL,
    [fldPortalUpdateDocuments] bit NULL,
    [fldPortalUpdateInvoices] bit NULL,
    [fldPortalUpdateProjects] bit NULL,
    [fldPortalUserID] int NULL,
    [fldPreferredLocation] int NULL,
    [fldProjectAdd] bit NULL,
    [fldProjectDel] bit NULL,
    [fldProjectDelivery] bit NULL,
    [fldProjectEdit] bit NULL,
    [fldProjectEstimateProcessing] bit NULL,
    [fldProjectList] bit NULL,
    [fldProjectManage] bit NULL,
    [fldProjectManager] bit NULL,
    [fldProjectPostStatus] bit NULL,
    [fldProjectReports] bit NULL,
    [fldProjectStatusHistory] bit NULL,
    [fldProjectTimeCard] bit NULL,
    [fldQBDirty] bit NULL,
    [fldQBEditSequence] nvarchar(255) NULL,
    [fldQBErrorDescription] nvarchar(max) NULL,
    [fldQBListID] nvarchar(255) NULL,
    [fldRecordsAdd] bit NULL,
    [fldRecordsBox] bit NULL,
    [fldRecordsDel] bit NULL,
    [fldRecordsEdit] bit NULL,
    [fldRecordsManage] bit NULL,
    [fldRecordsManager] bit NULL,
    [fldRecordsReports] bit NULL,
    [fldScheduleAdd] bit NULL,
    [fldScheduleDel] bit NULL,
    [fldScheduleDurationHr] int NULL,
    [fldScheduleDurationMin] int NULL,
    [fldScheduleEdit] bit NULL,
    [fldScheduleHistory] bit NULL,
    [fldScheduleMultiple] bit NULL,
    [fldScheduleReports] bit NULL,
    [fldScheduleTimeCard] bit NULL,
    [fldScheduleTransfer] bit NULL,
    [fldScheduleTypeID] int NULL,
    [fldShowProjectCost] bit NULL,
    [fldShowTips] bit NULL,
    [fldSignatureGraphic] image NULL,
    [fldSignatureText] nvarchar(50) NULL,
    [fldSocialSecurityNum] nvarchar(50) NULL,
    [fldSortOrder] float NULL,
    [fldStaffNumber] nvarchar(50) NULL,
    [fldState] nvarchar(50) NULL,
    [fldStatutory] bit NULL,
    [fldStorageInitialLocation] int NULL,
    [fldSubContractor] bit NULL,
    [fldSuperAdmin] bit NULL,
    [fldSuperUser] bit NULL,
    [fldTimeCardInsertLongWorkCodeDescription] bit NULL,
    [fldTimeCardSummaryListExpandCombos] bit NULL,
    [fldTimeCardSummaryListExpandNotes] bit NULL,
    [fldTimeCardSummaryListPopulateTime] bit NULL,
    [fldTimeCardSummaryListShowAcctNumber] bit NULL,
    [fldTimeCardSummaryListShowBillableTime] bit NULL,
    [fldTimeCardSummaryListShowDate] bit NULL,
    [fldTimeCardSummaryListShowNotes] bit NULL,
    [fldTimeCardSummaryListShowProject] bit NULL,
    [fldTimeCardSummaryListShowRate] bit NULL,
    [fldTimeCardSummaryListShowStartEndTimes] bit NULL,
    [fldTimeCardSummaryListShowStatus] bit NULL,
    [fldTimeCardSummaryListShowWorkCode] bit NULL,
    [fldTimeCardSummaryListShowWorkCodeDescription] bit NULL,
    [fldTimeKeeper] bit NULL,
    [fldTimeSheetPrintGroupByProjects] bit NULL,
    [fldTimeSheetPrintInterval] int NULL,
    [fldTimeSheetPrintSubTotalsByDate] bit NULL,
    [fldTitle] nvarchar(255) NULL,
    [fldToDosAdd] bit NULL,
    [fldToDosDel] bit NULL,
    [fldToDosEdit] bit NULL,
    [fldToDosHistory] bit NULL,
    [fldToDosTimeCard] bit NULL,
    [fldToDosTransfer] bit NULL,
    [fldTokenKey] uniqueidentifier NULL,
    [fldWorkPhone] nvarchar(50) NULL,
    [fldZip] nvarchar(50) NULL,
    [FullName] nvarchar(255) NULL,
    [GlobalRate] float NULL,
    [HRManager] bit NULL,
    [LastFirstName] nvarchar(255) NULL,
    [NumberSortOrder] float NULL,
    [OTisPTO] bit NULL,
    [PortalEmail] nvarchar(255) NULL,
    [PortalPassword] nvarchar(max) NULL,
    [PreparerID] int NULL,
    [ProFileUse] bit NULL,
    [ProjectCompletion] bit NULL,
    [ProjectDateEdit] bit NULL,
    [ProjectEditWorkList] bit NULL,
    [ProjectNoteAdd] bit NULL,
    [ProjectNoteDelete] bit NULL,
    [ProjectNoteEdit] bit NULL,
    [QBOId] nvarchar(255) NULL,
    [QBOSyncToken] nvarchar(max) NULL,
    [ScheduleManage] bit NULL,
    [SendEmailReminders] bit NULL,
    [SetupBilling] bit NULL,
    [SetupContacts] bit NULL,
    [SetupDocuments] bit NULL,
    [SetupMyCompanyInfo] bit NULL,
    [SetupOutlookSync] bit NULL,
    [SetupProjects] bit NULL,
    [SetupSchedule] bit NULL,
    [SetupStaff] bit NULL,
    [Signature] nvarchar(max) NULL,
    [StaffBudget] bit NULL,
    [StaffInformation] bit NULL,
    [SystemManager] bit NULL,
    [SystemSetup] bit NULL,
    [WorkWeek] int NULL
)
GO

CREATE TABLE [dbo].[tblFamilyInfo] (
    [fldFamilyInfoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowInFormLetters] bit NULL,
    [CreatedBy] int NULL,
    [CreatedDate] datetime NULL,
    [DependentNumber] int NULL,
    [fldAddressLine3] nvarchar(255) NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldBirthDate] datetime NULL,
    [fldContactID] int NULL,
    [fldCountry] nvarchar(50) NULL,
    [fldCustom1] nvarchar(50) NULL,
    [fldCustom2] nvarchar(50) NULL,
    [fldCustom3] nvarchar(50) NULL,
    [fldCustom4] nvarchar(50) NULL,
    [fldCustom5] nvarchar(50) NULL,
    [fldDriverLicense] nvarchar(50) NULL,
    [fldDriverLicenseExpDate] datetime NULL,
    [fldDriverLicenseIssueDate] datetime NULL,
    [fldDriverLicenseIssuingEntity] nvarchar(50) NULL,
    [fldEmail] nvarchar(255) NULL,
    [fldEmployer] nvarchar(255) NULL,
    [fldExchangeExternalID] nvarchar(max) NULL,
    [fldFamilyAddressLine1] nvarchar(255) NULL,
    [fldFamilyAddressLine2] nvarchar(255) NULL,
    [fldFamilyCity] nvarchar(50) NULL,
    [fldFamilySalutation] nvarchar(50) NULL,
    [fldFamilyState] int NULL,
    [fldFamilyZipCode] nvarchar(255) NULL,
    [fldFaxNumber] nvarchar(50) NULL,
    [fldFirstName] nvarchar(255) NULL,
    [fldGender] int NULL,
    [fldGreenCard] nvarchar(50) NULL,
    [fldGreenCardExpDate] datetime NULL,
    [fldGreenCardIssueDate] datetime NULL,
    [fldGreenCardIssuingEntity] nvarchar(50) NULL,
    [fldHomePhone] nvarchar(50) NULL,
    [fldLastName] nvarchar(255) NULL,
    [fldMiddleInitial] nvarchar(50) NULL,
    [fldMobileNumber] nvarchar(50) NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldOccupation] nvarchar(255) NULL,
    [fldPagerNumber] nvarchar(50) NULL,
    [fldPassport] nvarchar(50) NULL,
    [fldPassportExpDate] datetime NULL,
    [fldPassportIssueDate] datetime NULL,
    [fldPassportIssuingEntity] nvarchar(50) NULL,
    [fldProfessionID] int NULL,
    [fldRelationshipID] int NULL,
    [fldRelationshipTypeID] int NULL,
    [fldSocialSecurityNum] nvarchar(50) NULL,
    [fldWorkAddress] nvarchar(255) NULL,
    [fldWorkCity] nvarchar(50) NULL,
    [fldWorkPhone] nvarchar(50) NULL,
    [fldWorkPhoneExt] nvarchar(50) NULL,
    [fldWorkStateID] int NULL,
    [fldWorkSuite] nvarchar(50) NULL,
    [fldWorkZip] int NULL,
    [NumberSortOrder] float NULL,
    [SortOrder] float NULL,
    [SyncToLacerte] bit NULL,
    [UniqueID] int NULL,
    [SensitiveInfo] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblFileNames] (
    [fldFileNameID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldFileNameDesc] nvarchar(255) NULL,
    [fldFileNameMergeFields] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblFormLetterFields] (
    [fldFieldID] int NOT NULL PRIMARY KEY,
    [fldFieldKey] nvarchar(100) NULL,
    [fldFormLetterType] int NULL
)
GO

CREATE TABLE [dbo].[tblFormLetters] (
    [fldFormLetterID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldFormLetterBody] nvarchar(max) NULL,
    [fldFormLetterSignature] nvarchar(max) NULL,
    [fldFormLetterType] int NULL
)
GO

CREATE TABLE [dbo].[tblGoogleSync] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldEmployeeID] int NOT NULL DEFAULT 0,
    [fldContactSyncDate] datetime NOT NULL DEFAULT GETDATE(),
    [fldContactToken] nvarchar(max) NULL,
    [fldContactCredential] nvarchar(max) NULL,
    [fldTaskSyncDate] datetime NOT NULL DEFAULT GETDATE(),
    [fldTaskToken] nvarchar(max) NULL,
    [fldTaskCredential] nvarchar(max) NULL,
    [fldCalendarSyncDate] datetime NOT NULL DEFAULT GETDATE(),
    [fldCalendarToken] nvarchar(max) NULL,
    [fldCalendarCredential] nvarchar(max) NULL,
    [fldMailSyncDate] datetime NOT NULL DEFAULT GETDATE(),
    [fldMailToken] nvarchar(max) NULL,
    [fldMailCredential] nvarchar(max) NULL,
    [fldSettings] xml NULL,
    [fldAccountContact] nvarchar(150) NULL,
    [fldAccountTask] nvarchar(150) NULL,
    [fldAccountCalendar] nvarchar(150) NULL,
    [fldAccountMail] nvarchar(150) NULL
)
GO

CREATE TABLE [dbo].[tblInvoice] (
    [fldInvoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AlwaysPrintAmountInTotals] bit NULL,
    [ExcludeSalesTax] bit NULL,
    [FinanceChargeIsFlatFee] bit NULL,
    [FooterSize] int NULL,
    [GrandSubtotalDesc] nvarchar(max) NULL,
    [Note] nvarchar(max) NULL,
    [PageMargin] int NULL,
    [PayNowIsCanceled] bit NULL,
    [PayNowIssueDate] datetime NULL,
    [PayNowLastSent] datetime NULL,
    [PayNowLink] nvarchar(max) NULL,
    [PayNowSurchargeApplied] bit NULL,
    [PaymentCouponLocation] int NULL,
    [Portal2ID] int NULL,
    [PortalID] int NULL,
    [PrintAccountNumber] bit NULL,
    [PrintGrandSubtotal] bit NULL,
    [PrintSecondPageHeader] bit NULL,
    [ProFileID] nvarchar(255) NULL,
    [QBOId] nvarchar(255) NULL,
    [QBOSyncToken] nvarchar(max) NULL,
    [SalesTax] float NULL,
    [SalesTax2] float NULL,
    [SalesTaxDescription] nvarchar(max) NULL,
    [SalesTaxDescription2] nvarchar(max) NULL,
    [SummarizeExpense] bit NULL,
    [TaxRate] float NULL,
    [TaxRate2] float NULL,
    [TopMargin] int NULL,
    [fldAddedToQB] bit NULL,
    [fldApplyAmount] float NULL,
    [fldDateSortedHideHours] bit NULL,
    [fldDateSortedHideRate] bit NULL,
    [fldDateSortedHideStaff] bit NULL,
    [fldExpenseOverride] int NULL,
    [fldFinanceChargeAmount] float NULL,
    [fldHasLateCharge] bit NULL,
    [fldInvoiceAmount] float NULL,
    [fldInvoiceBillingAddress] nvarchar(max) NULL,
    [fldInvoiceBillingClosing] nvarchar(max) NULL,
    [fldInvoiceBillingDesc] nvarchar(max) NULL,
    [fldInvoiceBillingHeading] nvarchar(max) NULL,
    [fldInvoiceCompanyAddressLine1] nvarchar(max) NULL,
    [fldInvoiceCompanyAddressLine2] nvarchar(max) NULL,
    [fldInvoiceCompanyCity] nvarchar(255) NULL,
    [fldInvoiceCompanyName] nvarchar(255) NULL,
    [fldInvoiceContactID] int NULL,
    [fldInvoiceDate] datetime NULL,
    [fldInvoiceDblUnderline] bit NULL,
    [fldInvoiceDefaultLongWorkCodes] bit NULL,
    [fldInvoiceDefaultPrintHours] bit NULL,
    [fldInvoiceDefaultPrintStaff] bit NULL,
    [fldInvoiceDefaultPrintStaffOptions] int NULL,
    [fldInvoiceDiscount] float NULL,
    [fldInvoiceDiscountDesc] nvarchar(max) NULL,
    [fldInvoiceExpenseOverrideAmount] float NULL,
    [fldInvoiceExpenseOverrideDesc] nvarchar(max) NULL,
    [fldInvoiceFontType] nvarchar(255) NULL,
    [fldInvoiceGLID] int NULL,
    [fldInvoiceHideZeroTimeCards] bit NULL,
    [fldInvoiceIncludeBillingClosing] bit NULL,
    [fldInvoiceIncludeBillingHeading] bit NULL,
    [fldInvoiceIncludeExpense] bit NULL,
    [fldInvoiceIncludeExpenseNotes] bit NULL,
    [fldInvoiceIncludeLine] bit NULL,
    [fldInvoiceInlineExpenses] bit NULL,
    [fldInvoiceLblPaymentDesc] nvarchar(max) NULL,
    [fldInvoiceLblPreviousBalanceDesc] nvarchar(max) NULL,
    [fldInvoiceLblTotalBalanceDueDesc] nvarchar(max) NULL,
    [fldInvoiceLevelofDetail] int NULL,
    [fldInvoiceNetDays] int NULL,
    [fldInvoiceNowDate] datetime NULL,
    [fldInvoiceNumber] int NULL,
    [fldInvoicePrintAging] bit NULL,
    [fldInvoicePrintAmounts] bit NULL,
    [fldInvoicePrintExpense] bit NULL,
    [fldInvoicePrintInvoiceNumber] bit NULL,
    [fldInvoicePrintOnLetterhead] bit NULL,
    [fldInvoicePrintPrevBalancePayment] bit NULL,
    [fldInvoicePrintTimeCardNotes] bit NULL,
    [fldInvoicePrintWorkCodes] bit NULL,
    [fldInvoiceProjectID] int NULL,
    [fldInvoiceReconciled] bit NULL,
    [fldInvoiceSelectForPayment] bit NULL,
    [fldInvoiceShowSubtotal] bit NULL,
    [fldInvoiceStatusID] int NULL,
    [fldInvoiceSummaryAmount] float NULL,
    [fldInvoiceSupressPennies] bit NULL,
    [fldInvoiceToBePrinted] bit NULL,
    [fldInvoiceTotalLineDescription] nvarchar(max) NULL,
    [fldInvoiceTotalLineDescriptionExp] nvarchar(max) NULL,
    [fldInvoiceTypeNewID] int NULL,
    [fldInvoiceUnderlineTotal] bit NULL,
    [fldInvoiceUseLetterheadGraphic] bit NULL,
    [fldLateChargeDescription] nvarchar(max) NULL,
    [fldLateChargeEnable] bit NULL,
    [fldLateChargeFlatFee] money NULL,
    [fldLateChargeInterestRate] float NULL,
    [fldLateChargeType] int NULL,
    [fldLetterShowRates] bit NULL,
    [fldPayNowExpiryDate] datetime NULL,
    [fldPayNowIsPaid] bit NULL,
    [fldPayNowMerchantProfileID] nvarchar(255) NULL,
    [fldPayNowToken] nvarchar(max) NULL,
    [fldQBHide] bit NULL,
    [fldQBID] nvarchar(255) NULL,
    [fldinvoiceBalanceTotal] float NULL,
    [fldinvoiceCompanyState] nvarchar(255) NULL,
    [fldinvoiceDefaultEmailFormat] int NULL,
    [fldinvoiceDefaultPrintColumns] bit NULL,
    [fldinvoiceDefaultPrintRates] bit NULL,
    [fldinvoiceDefaultToBeEmailed] bit NULL,
    [fldinvoiceFontSize] int NULL,
    [fldinvoiceZeroAmountDesc] nvarchar(max) NULL,
    [fldinvoicecompanyZip] nvarchar(255) NULL,
    [QBOHide] bit NULL,
    [OriginalInvoiceContactID] int NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceDepartmentDescription] (
    [fldInvoiceDepartmentDescriptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceID] int NULL,
    [fldDepartmentDescription] nvarchar(max) NULL,
    [fldDepartmentOverride] money NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceDSDesc] (
    [fldInvoiceDSDescID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblInvoiceFlatRate] (
    [fldInvoiceFlatRateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceAmount] money NULL,
    [fldNumberOfInvoices] int NULL,
    [fldCurrentInvoiceID] int NULL,
    [fldContactID] int NULL,
    [fldStartingDate] datetime NULL,
    [fldInterval] int NULL,
    [fldIntervalUnits] nvarchar(3) NULL,
    [fldSummaryParagraph] nvarchar(max) NULL,
    [fldEnabled] bit NULL,
    [fldInvoiceCount] int NULL,
    [fldCurrentInvoiceDate] datetime NULL,
    [fldNextInvoiceDate] datetime NULL,
    [fldCreate] bit NULL,
    [fldWorkCodeIDs] nvarchar(255) NULL,
    [fldProjectID] int NULL,
    [fldIncludeWip] bit NULL,
    [fldIncludeRemainingWip] bit NULL,
    [fldContactIDs] nvarchar(255) NULL,
    [fldWaitDays] int NULL,
    [fldDescription] nvarchar(max) NULL,
    [fldGLID] int NULL,
    [SSMA_TimeStamp] rowversion NOT NULL,
    [fldFlatRateWorkCode] int NULL,
    [WorkCodeIDs] nvarchar(max) NULL,
    [ContactIDs] nvarchar(max) NULL,
    [InvoiceType] int NULL,
    [LevelOfDetail] int NULL,
    [InvoiceStatus] int NULL,
    [fldProjectIDs] nvarchar(max) NULL,
    [AutoAddExpenseItems] bit NULL,
    [ExpenseTimeCardWorkCodeID] int NULL,
    [ExpenseTimeCardNote] nvarchar(max) NULL,
    [ExpenseXML] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceGroupDescription] (
    [fldInvoiceGroupDescriptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceID] int NULL,
    [fldGroupDescription] nvarchar(max) NULL,
    [fldGroupOverride] money NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceLateCharge] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [InvoiceID] int NOT NULL DEFAULT 0,
    [InvoiceContactID] int NOT NULL DEFAULT 0,
    [LateFeeAmount] float NOT NULL DEFAULT 0,
    [LateFeeAssessDate] datetime NOT NULL DEFAULT GETDATE(),
    [LateFeeInterestRate] float NOT NULL DEFAULT 0,
    [LateInvoiceID] int NOT NULL DEFAULT 0,
    [LateInvoiceNumber] int NOT NULL DEFAULT 0,
    [LateInvoiceChargeableAmount] float NOT NULL DEFAULT 0,
    [LateInvoiceDate] datetime NOT NULL DEFAULT GETDATE(),
    [GracePeriodValue] int NOT NULL DEFAULT 0,
    [GracePeriodUnit] int NOT NULL DEFAULT 0,
    [LateFeeInterestPeriod] int NULL,
    [LateFeeInterestPeriodUnit] int NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceNumberRanges] (
    [RangeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BeginningNumber] int NULL,
    [EndingNumber] int NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceProjectDescription] (
    [fldInvoiceProjectDescriptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceID] int NULL,
    [fldInvoiceProjectDescription] nvarchar(max) NULL,
    [fldProjectOverride] money NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceStaffDescription] (
    [fldInvoiceStaffDescriptionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceID] int NULL,
    [fldStaffDescription] nvarchar(max) NULL,
    [fldStaffOverride] money NULL
)
GO

CREATE TABLE [dbo].[tblInvoiceWorkCodeDescription] (
    [fldID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldIWCDInvoiceID] int NULL,
    [fldIWCDDescription] nvarchar(max) NULL,
    [TotalBillableDollars] money NULL
)
GO

CREATE TABLE [dbo].[tblLabelConfigs] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CustomHeight] float NULL,
    [CustomHorizPitch] float NULL,
    [CustomItemsAcross] int NULL,
    [CustomItemsDown] int NULL,
    [CustomLeftMargin] float NULL,
    [CustomTopMargin] float NULL,
    [CustomVertPitch] float NULL,
    [CustomWidth] float NULL,
    [IsCustom] bit NULL,
    [LabelContent] nvarchar(max) NULL,
    [LabelName] nvarchar(255) NULL,
    [LabelTypeID] int NULL
)
GO

CREATE TABLE [dbo].[tblMessengerLog] (
    [fldMessengerLogID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblMyCompanyInfo] (
    [fldCompanyID] int NOT NULL PRIMARY KEY,
    [fldAddressLine1] nvarchar(255) NULL,
    [fldAddressLine2] nvarchar(255) NULL,
    [fldAddressLine3] nvarchar(255) NULL,
    [fldAGANEnable] bit NULL,
    [fldAGANLeadingZeroes] bit NULL,
    [fldAGANLetters] int NULL,
    [fldAGANNumbers] int NULL,
    [fldAgingToday] bit NULL,
    [fldAllowCallToTC] bit NULL,
    [fldAllowProjectToTC] bit NULL,
    [fldAllowScheduleToTC] bit NULL,
    [fldAllowStatusToTC] bit NULL,
    [fldAllowToDoToTC] bit NULL,
    [fldApportionBehavior] int NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldBeginningDate] datetime NULL,
    [fldBillingOptions] int NULL,
    [fldBudgetUsesTimeCards] bit NULL,
    [fldCheckSum] int NULL,
    [fldCity] nvarchar(50) NULL,
    [fldCompanyName] nvarchar(255) NULL,
    [fldCompanyTypeID] real NULL,
    [fldConflictCheckText] nvarchar(max) NULL,
    [fldCopyProjectNotes] bit NULL,
    [fldCustom1Label] nvarchar(255) NULL,
    [fldCustom2Label] nvarchar(255) NULL,
    [fldCustom3Label] nvarchar(255) NULL,
    [fldCustom4Label] nvarchar(255) NULL,
    [fldCustom5Label] nvarchar(255) NULL,
    [fldDefaultAreaCode] nvarchar(255) NULL,
    [fldDefaultProjecStatustNotUnprocessedTaskListOn] bit NULL,
    [fldDefaultProjecStatustUnprocessedTaskListOn] bit NULL,
    [fldDefaultProjecStatustUnprocessedTaskListValue] smallint NULL,
    [fldDefaultProjectDueDateTaskListOn] bit NULL,
    [fldDefaultProjectDueDateTaskListValue] smallint NULL,
    [fldDefaultProjectEstimateTaskListOn] bit NULL,
    [fldDefaultProjectEstimateTaskListUnit] int NULL,
    [fldDefaultProjectEstimateTaskListValue] smallint NULL,
    [fldDocManageEmailInv] bit NULL,
    [fldDocManageFileType] bit NULL,
    [fldDocManageInv] bit NULL,
    [fldDocManageInvReprint] smallint NULL,
    [fldDocManageWordInv] bit NULL,
    [fldDocumentArchiveMonthInterval] int NULL,
    [fldDocumentArchiveYearInterval] int NULL,
    [fldDocumentAutoCreateFolders] bit NULL,
    [fldDocumentManageFolders] bit NULL,
    [fldDocumentManageFoldersPath] nvarchar(max) NULL,
    [fldDocumentManageFoldersSelection] smallint NULL,
    [fldDocumentMoveFile] bit NULL,
    [fldDocumentRequireFileType] bit NULL,
    [fldDocumentRequireProject] bit NULL,
    [fldEmailCorrectSetup] bit NULL,
    [fldEmailSendType] int NULL,
    [fldEmailSMTPAccount] nvarchar(255) NULL,
    [fldEmailSMTPAuthenticationType] int NULL,
    [fldEmailSMTPMailFrom] nvarchar(255) NULL,
    [fldEmailSMTPPassword] nvarchar(max) NULL,
    [fldEmailSMTPServer] nvarchar(255) NULL,
    [fldFaxPhone] nvarchar(50) NULL,
    [fldFooterImage] image NULL,
    [fldIncludeCredits] bit NULL,
    [fldInstallDate] datetime NULL,
    [fldInvoiceAutoApportionFlatRate] bit NULL,
    [fldInvoiceBalanceIntervalSwitch] int NULL,
    [fldInvoiceBodyPageFooter] nvarchar(max) NULL,
    [fldInvoiceBodyPageHeader] nvarchar(max) NULL,
    [fldInvoiceDblUnderline] bit NULL,
    [fldinvoiceDefaultBalanceDueDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultClosingParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultDescParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultDiscountDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultEmailFormat] int NULL,
    [fldInvoiceDefaultHeaderParagraph] nvarchar(max) NULL,
    [fldInvoiceDefaultIncludeExpense] bit NULL,
    [fldInvoiceDefaultLevelofDetail] int NULL,
    [fldInvoiceDefaultLongWorkCodes] bit NULL,
    [fldInvoiceDefaultPaymentDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultPrevBalanceDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultPrintAging] bit NULL,
    [fldInvoiceDefaultPrintColumns] bit NULL,
    [fldInvoiceDefaultPrintHours] bit NULL,
    [fldInvoiceDefaultPrintPrevBalancePayment] bit NULL,
    [fldInvoiceDefaultPrintRates] bit NULL,
    [fldInvoiceDefaultShowSubtotal] bit NULL,
    [fldInvoiceDefaultToBeEmailed] bit NULL,
    [fldInvoiceDefaultToBePrinted] bit NULL,
    [fldInvoiceDefaultTotalLineDesc] nvarchar(255) NULL,
    [fldInvoiceDefaultTotalLineDescExp] nvarchar(50) NULL,
    [fldInvoiceDefaultType] int NULL,
    [fldInvoiceDefaultTypeNew] int NULL,
    [fldInvoiceDefaultUseClosing] bit NULL,
    [fldInvoiceDefaultUseHeader] bit NULL,
    [fldInvoiceDefaultUseLetterHead] bit NULL,
    [fldInvoiceDefaultUseLetterheadGraphic] bit NULL,
    [fldinvoiceDefaultZeroAmountDesc] nvarchar(255) NULL,
    [fldInvoiceEmailMessage] nvarchar(max) NULL,
    [fldInvoiceEmailSubject] nvarchar(max) NULL,
    [fldInvoiceFirstPageFooter] nvarchar(max) NULL,
    [fldInvoiceFontSize] int NULL,
    [fldInvoiceFontType] nvarchar(255) NULL,
    [fldInvoiceIncludeLine] bit NULL,
    [fldInvoiceInlineExpenses] bit NULL,
    [fldInvoicePreviousBalanceInterval] int NULL,
    [fldInvoicePrintAccountNumber] bit NULL,
    [fldInvoicePrintAmounts] bit NULL,
    [fldInvoicePrintTimeCardNotes] bit NULL,
    [fldInvoicePrintWorkCodes] bit NULL,
    [fldInvoiceProtectFinal] bit NULL,
    [fldInvoiceSplitProjects] bit NULL,
    [fldInvoiceStartNumber] int NULL,
    [fldInvoiceSupressReviewWatermark] bit NULL,
    [fldInvoiceTotal] bit NULL,
    [fldInvoiceUnderlineTotal] bit NULL,
    [fldInvoiceUseLetterheadGraphic] bit NULL,
    [fldLateChargeDescription] nvarchar(max) NULL,
    [fldLateChargeEnable] bit NULL,
    [fldLateChargeFlatFee] money NULL,
    [fldLateChargeInterestOnInterest] bit NULL,
    [fldLateChargeInterestRate] float NULL,
    [fldLateChargeInterval] int NULL,
    [fldLateChargeIntervalUnits] int NULL,
    [fldLateChargeSummaryParagraph] nvarchar(max) NULL,
    [fldLateChargeType] int NULL,
    [fldListManage21AllowQuickAdd] bit NULL,
    [fldListManage22AllowQuickAdd] bit NULL,
    [fldMailingLabelFont] int NULL,
    [fldMailingLabelFormat] int NULL,
    [fldMileageDescription] nvarchar(max) NULL,
    [fldMileageRate] money NULL,
    [fldOffice] nvarchar(50) NULL,
    [fldPassword] nvarchar(max) NULL,
    [fldPayPeriodID] int NULL,
    [fldPayRollEndDate] datetime NULL,
    [fldPeriod1stBegin] int NULL,
    [fldPeriod2ndBegin] int NULL,
    [fldPeriodEndingWeekDay] int NULL,
    [fldPrintInvoiceNumber] bit NULL,
    [fldProjectActivityListRed] bit NULL,
    [fldProjectActivityListRedCost] float NULL,
    [fldProjectActivityListRedHour] float NULL,
    [fldProjectActivityListRedPrice] float NULL,
    [fldProjectActivityListYellow] bit NULL,
    [fldProjectActivityListYellowCost] float NULL,
    [fldProjectActivityListYellowHour] float NULL,
    [fldProjectActivityListYellowPrice] float NULL,
    [fldProjectAllowMultipleStatuses] bit NULL,
    [fldProjectCreateStatusGroups] bit NULL,
    [fldProjectDefaultStatusID] int NULL,
    [fldProjectEnableEstimates] bit NULL,
    [fldProjectEnforceStatusOrder] bit NULL,
    [fldProjectEstimatePopupOn] bit NULL,
    [fldProjectEstimatePopupUnit] int NULL,
    [fldProjectEstimatePopupValue] int NULL,
    [fldProjectPopup] bit NULL,
    [fldProjectPopupReminderRed] bit NULL,
    [fldProjectPopUpReminderRedCost] float NULL,
    [fldProjectPopUpReminderRedHour] float NULL,
    [fldProjectPopUpReminderRedPrice] float NULL,
    [fldProjectPopupReminderYellow] bit NULL,
    [fldProjectPopupReminderYellowCost] float NULL,
    [fldProjectPopupReminderYellowHour] float NULL,
    [fldProjectPopupReminderYellowPrice] float NULL,
    [fldProjectPopupValue] int NULL,
    [fldProjectRequire] bit NULL,
    [fldProjectRequireDurations] bit NULL,
    [fldProjectRequireLocations] bit NULL,
    [fldProjectRequireReceiveDate] bit NULL,
    [fldProjectStatusNotUnprocessedPopupOn] bit NULL,
    [fldProjectStatusUnprocessedPopupOn] bit NULL,
    [fldProjectStatusUnprocessedPopupValue] int NULL,
    [fldProjectUseStatusGroups] bit NULL,
    [fldPurchasePackage] nvarchar(50) NULL,
    [fldPurchasePassword] nvarchar(max) NULL,
    [fldQBExportInvoices] bit NULL,
    [fldQBSummaryInvDescription] nvarchar(max) NULL,
    [fldRanExistingUserRights] bit NULL,
    [fldReoccurConfirmationLetter] bit NULL,
    [fldRestrictTimeEntry] bit NULL,
    [fldRestrictTimeEntryDays] int NULL,
    [fldSalesTaxExpenseCode] int NULL,
    [fldSalesTaxPercentage] real NULL,
    [fldScheduleConfirmationCall] bit NULL,
    [fldScheduleConfirmationStaffID] int NULL,
    [fldScheduleConfirmationUnit] int NULL,
    [fldScheduleConfirmationValue] int NULL,
    [fldScheduleDurationHr] int NULL,
    [fldScheduleDurationMin] int NULL,
    [fldScheduleFilterSubjects] bit NULL,
    [fldScheduleFilterWorkCodes] bit NULL,
    [fldSchedulePersonal] bit NULL,
    [fldSchedulePersonalContactID] int NULL,
    [fldSchedulePopup] bit NULL,
    [fldScheduleRecur] bit NULL,
    [fldScheduleRecurValue] int NULL,
    [fldScheduleReminderOn] bit NULL,
    [fldScheduleReminderUnit] int NULL,
    [fldScheduleReminderValue] int NULL,
    [fldScheduleTypeID] int NULL,
    [fldStartingCaseNumber] int NULL,
    [fldState] nvarchar(50) NULL,
    [fldStorageCaption1] nvarchar(50) NULL,
    [fldStorageCaption2] nvarchar(50) NULL,
    [fldStorageCaption3] nvarchar(50) NULL,
    [fldStorageCaption4] nvarchar(50) NULL,
    [fldStorageCaption5] nvarchar(50) NULL,
    [fldSubtitle] nvarchar(255) NULL,
    [fldSupressPennies] bit NULL,
    [fldTimeCardClientsOnly] bit NULL,
    [fldTimeCardDecimals] int NULL,
    [fldTimeCardNote] nvarchar(max) NULL,
    [fldTimeCardShowCompletedProjects] bit NULL,
    [fldTimeCardUseProjectRate] money NULL,
    [fldTimersIndividual] bit NULL,
    [fldUD1Caption] nvarchar(255) NULL,
    [fldUD2Caption] nvarchar(255) NULL,
    [fldUD3Caption] nvarchar(255) NULL,
    [fldUD4Caption] nvarchar(255) NULL,
    [fldUD5Caption] nvarchar(255) NULL,
    [fldUD6Caption] nvarchar(255) NULL,
    [fldUD7Caption] nvarchar(255) NULL,
    [fldUD8Caption] nvarchar(255) NULL,
    [fldUDAccountingCaption] nvarchar(255) NULL,
    [fldUDEstimateCaption] nvarchar(255) NULL,
    [fldUDMarketingCaption] nvarchar(255) NULL,
    [fldUDOrganizerCaption] nvarchar(255) NULL,
    [fldUDPayrollCaption] nvarchar(255) NULL,
    [fldUDPersonalCaption] nvarchar(255) NULL,
    [fldUDSalesCaption] nvarchar(255) NULL,
    [fldUDTaxCaption] nvarchar(255) NULL,
    [fldUseMyCompanyCityStateZipAsDefault] bit NULL,
    [fldUseTextForFooter] bit NULL,
    [fldVoicePhone1] nvarchar(50) NULL,
    [fldVoicePhone2] nvarchar(50) NULL,
    [fldYearly] nvarchar(50) NULL,
    [fldZip] nvarchar(50) NULL,
    [fldLetterheadGraphic] image NULL
)
GO

CREATE TABLE [dbo].[tblMyCompanyInfo2] (
    [fldMyCompanyInfo2ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCompanyID] int NULL,
    [fldQBARAccountListID] nvarchar(32) NULL,
    [fldListManage33AllowQuickAdd] bit NULL,
    [fldPortalID] int NULL,
    [fldSendEmailReminders] bit NULL,
    [fldEmailOpening] nvarchar(max) NULL,
    [fldEmailClosing] nvarchar(max) NULL,
    [fldEmailReminderSubject] nvarchar(255) NULL,
    [fldConfirmationCallAppointmentTypes] nvarchar(max) NULL,
    [fldSchedulePopupValue] int NULL,
    [fldSchedulePopupUnit] int NULL,
    [fldEmailReminderScheduleTypes] nvarchar(max) NULL,
    [fldActivityListDeliveryYellowAlert] int NULL,
    [fldActivityListDeliveryRedAlert] int NULL,
    [fldReminderDeliveryYellowAlert] int NULL,
    [fldReminderDeliveryRedAlert] int NULL,
    [fldScheduleExcludedContactIDs] nvarchar(max) NULL,
    [fldSchedulePostStatus] bit NULL,
    [fldInvoiceDefaultIncludeExpenseNotes] bit NULL,
    [fldInvoiceSuppressPaidInFullWatermark] bit NULL,
    [fldPortalAliasID] int NULL,
    [fldPortalAlias] nvarchar(250) NULL,
    [fldReviewActivityListOn] bit NULL,
    [fldReviewActivityListUnit] int NULL,
    [fldReviewActivityListValue] int NULL,
    [fldReviewPopupOn] bit NULL,
    [fldReviewPopupUnit] int NULL,
    [fldReviewPopupValue] int NULL,
    [fldAllowReviewToTC] bit NULL,
    [fldAutoCreateProjectStatusOnReceived] bit NULL,
    [fldAutoCreateProjectReceivedOnStatus] bit NULL,
    [fldCopyBudgetInfo] bit NULL,
    [fldAutoFillStatusBegin] bit NULL,
    [fldDelinquencyDays] int NULL,
    [fldDelinquencyDollars] money NULL,
    [fldQBCompanyPath] nvarchar(255) NULL,
    [fldQBPayrollAccount] nvarchar(50) NULL,
    [fldTemplateDirectory] nvarchar(255) NULL,
    [fldUserAutoUpdate] bit NULL,
    [fldFinishedQBTutorial] bit NULL,
    [dFID] nvarchar(15) NULL,
    [SendDropFolderPIN] bit NULL,
    [DropFolderNewFileEmail] nvarchar(max) NULL,
    [MyDropFolderName] nvarchar(255) NULL,
    [DropFolderNewFileSubject] nvarchar(255) NULL,
    [DropFolderUsesOutlook] bit NULL,
    [InvoicesConverted] bit NULL,
    [DefaultProjectPriority] int NULL,
    [OTCalculationType] int NULL,
    [InvoiceShowStaff] bit NULL,
    [otAcctNum] nvarchar(25) NULL,
    [LetterheadWidth] int NULL,
    [LetterheadHeight] int NULL,
    [wysiwygData] nvarchar(max) NULL,
    [RollOverBudgetActuals] bit NULL,
    [AlwaysApportionTimeCards] bit NULL,
    [fldPrepopulateDocYear] bit NULL,
    [SalesTaxDescription] nvarchar(100) NULL,
    [DocYearMinusOne] bit NULL,
    [RolloverProjectMissingInfo] bit NULL,
    [fldProjectDueDateDaysBefore] int NULL,
    [fldCallsDaysOld] int NULL,
    [fldTimeNotBilledDaysOld] int NULL,
    [LateFeeInterval] int NULL,
    [LateFeeIntervalSwitch] int NULL,
    [fldInvoiceDefaultPrintStaff] bit NULL,
    [ApplySalesTaxBeforeDiscount] bit NULL,
    [ReturnedCheckFee] float NULL,
    [ReturnedCheckDesc] nvarchar(50) NULL,
    [fldInvoiceDefaultPrintStaffOptions] int NULL,
    [fldMissingInfoEmailSubject] nvarchar(max) NULL,
    [fldMissingInfoEmailOpening] nvarchar(max) NULL,
    [fldMissingInfoEmailClosing] nvarchar(max) NULL,
    [fldDropFolderNewPasswordSubject] nvarchar(max) NULL,
    [fldDropFolderNewPasswordOpening] nvarchar(max) NULL,
    [fldDropFolderNewPasswordClosing] nvarchar(max) NULL,
    [fldDropFolderNewFileClosing] nvarchar(max) NULL,
    [fldInvoiceClosing] nvarchar(max) NULL,
    [fldDocumentSubject] nvarchar(max) NULL,
    [fldDocumentOpening] nvarchar(max) NULL,
    [fldDocumentClosing] nvarchar(max) NULL,
    [fldProjectStatusSubject] nvarchar(max) NULL,
    [fldProjectStatusOpening] nvarchar(max) NULL,
    [fldProjectStatusClosing] nvarchar(max) NULL,
    [UseDeadlineReminders] bit NULL,
    [KeepPreviousStaff] bit NULL,
    [SecureTransferProtocol] int NULL,
    [HideZeroTimeCards] bit NULL,
    [MinimumLateChargeAmount] float NULL,
    [ProjectPromptIfWIPExists] bit NOT NULL DEFAULT 0,
    [RoundActualTime] int NULL,
    [RoundBillableTime] int NULL,
    [TimeCardDecimalsActual] int NULL,
    [PageMargin] int NULL,
    [PaymentCouponLocation] int NULL,
    [BankAccountNumber] nvarchar(20) NULL,
    [BankRoutingNumber] nvarchar(20) NULL,
    [BankAddress] nvarchar(max) NULL,
    [BankCompanyAddress] nvarchar(max) NULL,
    [PrintGrandSubtotal] bit NULL,
    [PrintSecondPageHeader] bit NULL,
    [AlwaysPrintAmountInTotals] bit NULL,
    [fldAllowProjNoteToTC] bit NULL,
    [UseAcctNumberInDocMgmt] bit NULL,
    [SummarizeExpense] bit NULL,
    [PrintExpense] bit NULL,
    [HideDollarsInWorkList] bit NULL,
    [GrandSubtotalDesc] nvarchar(50) NULL,
    [TopMargin] int NULL,
    [RequireProjectOnlyIfExists] bit NULL,
    [AutoPopulateProjects] bit NULL,
    [DisableTimeCardCancel] bit NULL,
    [DocumentPromptForCategoryOnDragDrop] bit NULL,
    [PauseTimersOnNew] bit NULL,
    [UseWorkListItemsInBudgets] bit NULL,
    [CompleteProjectOnLastAssignment] bit NULL,
    [BalanceToday] bit NULL,
    [DocumentArchivePath] nvarchar(max) NULL,
    [SMTPPort] int NULL,
    [SMTPSSL] bit NULL,
    [DisallowCompletedDelete] bit NULL,
    [UseProjectBudgets] bit NULL,
    [BudgetRollOverOption] int NULL,
    [FYEnding] datetime NULL,
    [MaxLateFeeDays] int NULL,
    [CustomGraphic] varbinary(max) NULL,
    [RequireFileNames] bit NULL,
    [NotUnprocessedPopupDays] int NULL,
    [NotUnprocessedActivityListDays] int NULL,
    [AutoSelectFirstBudgetMatch] bit NULL,
    [fldAutoAssignStatusEndDate] bit NULL,
    [PromptForFileName] bit NULL,
    [CompleteCheckListBeforeTask] bit NULL,
    [DefaultTaxRegionID] int NULL,
    [SalesTaxDescription2] nvarchar(100) NULL,
    [ProFileSilentUpdate] bit NULL,
    [ProFileContactTypes] nvarchar(max) NULL,
    [ProFileUpdateClient] bit NULL,
    [ProFileDefaultCategory] nvarchar(max) NULL,
    [ProFileDefaultDirectory] nvarchar(max) NULL,
    [DemandForceAPIKey] nvarchar(max) NULL,
    [DemandForceUserName] nvarchar(max) NULL,
    [DemandForcePassword] nvarchar(max) NULL,
    [DemandForceSyncNow] bit NULL,
    [DemandForceSyncEnabled] bit NULL,
    [AllowProjectCompleteOnTimer] bit NULL,
    [ShowAllAssignmentsInTimeCards] bit NULL,
    [ShowBudgetsInTimeCards] bit NULL,
    [ProFileUpdateCompleted] bit NULL,
    [fldCompanyCountryID] int NULL,
    [AddNoteContactSent] bit NULL,
    [AddNoteInvoiceSent] bit NULL,
    [ProFileCreateProject] bit NULL,
    [LacerteYear] int NULL,
    [SyncToLacerte] bit NULL,
    [LacerteContactTypes] nvarchar(100) NULL,
    [LacerteSilentUpdate] bit NULL,
    [LacerteUpdateLocked] bit NULL,
    [ProFileDefaultDirectoryT2] nvarchar(max) NULL,
    [ProFileDefaultDirectoryT3] nvarchar(max) NULL,
    [ProFileDefaultDirectoryOther] nvarchar(max) NULL,
    [LacerteExecutablePath] nvarchar(max) NULL,
    [QuickBooksSilentUpdate] bit NULL,
    [QuickBooksSilentUpdateContacts] bit NULL,
    [QuickBooksSilentUpdateInvoices] bit NULL,
    [QuickBooksSilentUpdateTimeCards] bit NULL,
    [QuickBooksSilentUpdatePayments] bit NULL,
    [QuickBooksSilentUpdateStaff] bit NULL,
    [QuickBooksSilentUpdateGL] bit NULL,
    [QuickBooksSilentUpdateContactTypes] nvarchar(255) NULL,
    [QuickBooksSilentUpdateEntityTypes] nvarchar(255) NULL,
    [QuickBooksPromptUpdateContacts] bit NULL,
    [LacerteSyncUseTitleCase] bit NULL,
    [LacerteSyncImportChildren] bit NULL,
    [MakeNotesPermanent] bit NULL,
    [IncludeInFormLettersMain] bit NULL,
    [IncludeInFormLettersAlt] bit NULL,
    [CreateProjectOnLacerteClientCreation] bit NULL,
    [AllowNoteToTC] bit NULL,
    [LacerteSyncSSNFEIN] bit NULL,
    [LacerteSyncPasswordProtected] bit NULL,
    [LetterheadCustomHeight] int NULL,
    [LetterheadCustomWidth] int NULL,
    [LetterheadCustomXPosition] int NULL,
    [LetterheadCustomYPosition] int NULL,
    [LetterheadUseCustomPosition] bit NULL,
    [AddToPermanentNote] bit NULL,
    [QuickBooksSettings] xml NULL,
    [InvoiceFooterSize] int NULL,
    [SelectedInvoiceNumberRangeID] int NULL,
    [fldNote2DocumentCategory] int NULL,
    [fldToDo2DocumentCategory] int NULL,
    [fldCall2DocumentCategory] int NULL,
    [fldAppt2DocumentCategory] int NULL,
    [PortalScheduleRequestDefaultEventTypeID] int NULL,
    [PortalApiKey] nvarchar(100) NULL,
    [PortalEmailsFrom] nvarchar(max) NULL,
    [PortalEmailsFromDisplay] nvarchar(max) NULL,
    [ModifiedDate] datetime NULL,
    [fldPortalDocManagementProject] int NULL,
    [fldPortalDocManagementYear] int NULL,
    [fldPortalDocManagementCategory] int NULL,
    [fldUseHTMLEmails] bit NULL,
    [fldCityStateZipFlag] int NULL,
    [SyncTitleCaseToLacerte] bit NULL,
    [ProfileIncludeInvoices] bit NULL,
    [fldCYTELORServerName] nvarchar(max) NULL,
    [fldCYTELORServerIP] nvarchar(max) NULL,
    [DisablePrintAsOnLacerteSync] bit NULL,
    [PrintProgressBillTitle] bit NULL,
    [CompanyGroupID] int NULL,
    [eSignDocumentPath] nvarchar(max) NULL,
    [StatusOptionsSource] int NULL,
    [ChargeInterestMonthly] bit NULL,
    [MonthlyInterestRate] float NULL,
    [GracePeriod] int NULL,
    [IncludeStatementOnInvoice] bit NULL,
    [IncludeWipReportOnInvoice] bit NULL,
    [GracePeriodUnit] int NULL,
    [NewLateFeeDoNotCalcOption] int NULL,
    [LateFeeInterestPeriod] int NULL,
    [LateFeeInterestPeriodUnit] int NULL,
    [VoicemailDocumentCategoryID] int NULL,
    [APXMerchantProfileID] nvarchar(20) NULL,
    [APXMerchantID] nvarchar(20) NULL,
    [APXRegCheckDate] datetime NULL,
    [APXTrustMerchantProfileID] nvarchar(20) NULL,
    [APXTrustMerchantID] nvarchar(20) NULL,
    [APXEnabled] bit NULL,
    [AddNotePaymentSent] bit NULL,
    [ExchangeTokenCache] varbinary(max) NOT NULL DEFAULT 0,
    [APXPortalEnabled] bit NULL,
    [APXExpiryDays] smallint NULL,
    [APXMfaOptions] nvarchar(max) NULL,
    [APXMfaRequired] bit NULL,
    [APXEmployeeIDNotification] int NULL,
    [QBOAccessToken] nvarchar(max) NULL,
    [QBOAccessTokenCreationDateTime] datetime NULL,
    [QBOCompanyId] nvarchar NULL,
    [QBOAccessTokenSecret] nvarchar(max) NULL,
    [QBOAccountSettings] nvarchar(max) NULL,
    [QBORefreshToken] nvarchar(max) NULL,
    [QuickBooksDesktopSelected] bit NULL,
    [QuickBooksOnlineSilentUpdateContactTypes] nvarchar(255) NULL,
    [QuickBooksOnlineSilentUpdate] bit NULL,
    [Portal2APIKey] nvarchar(max) NULL,
    [Portal2Enabled] bit NULL,
    [APXURL] nvarchar(max) NULL,
    [QBOCanadaEdition] bit NULL,
    [Portal2AutoDownloadEnabled] bit NULL,
    [APXPennyTest] bit NULL,
    [APXSurchargeClient] bit NULL,
    [APXSurchargeAlwaysAsk] bit NULL,
    [WIPInvoiceLockDate] datetime NULL,
    [prodCode] nvarchar(50) NULL,
    [DemandForceSettings] nvarchar(max) NULL,
    [DFPasswordSubject] nvarchar(255) NULL,
    [DFPasswordBody] nvarchar(max) NULL,
    [fldRemoteQuestionnaireSubject] nvarchar(255) NULL,
    [fldRemoteQuestionnaireBody] nvarchar(max) NULL,
    [fldRemoteQuestionnaireClosing] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblNotes] (
    [fldNoteID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldContactID] int NULL,
    [fldNoteSubject] nvarchar(95) NULL,
    [fldNoteMemo] nvarchar(max) NULL,
    [fldNoteDate] datetime NULL,
    [fldNoteTime] nvarchar(50) NULL,
    [fldEmployeeID] int NULL,
    [IsArchived] bit NULL,
    [IsDeleted] bit NULL,
    [IsDirty] bit NULL,
    [IsNew] bit NULL,
    [IsPrivate] bit NULL,
    [UniqueID] int NULL,
    [fldSyncWithPalm] bit NULL,
    [fldSentToTimeCard] bit NULL,
    [fldModifiedDate] datetime NULL,
    [fldModifiedBy] int NULL,
    [fldCreatedBy] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldOutlookDirty] bit NULL,
    [fldOutlookEntryID] nvarchar(48) NULL,
    [fldOutlookLastModified] datetime NULL,
    [EventTypeID] int NULL,
    [ReminderOn] bit NULL,
    [ActivityListEmployeeID] int NULL,
    [Completed] bit NOT NULL DEFAULT 0,
    [CompletedStaffID] int NULL,
    [CompletedDate] datetime NULL,
    [CompletedTime] datetime NULL,
    [ShowOnCalendar] bit NULL,
    [IsCalendarReminder] bit NULL,
    [IsPermanent] bit NULL,
    [ActivityValue] int NULL,
    [ActivityUnit] int NULL
)
GO

CREATE TABLE [dbo].[tblPayment] (
    [fldPaymentID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldPaymentContactID] int NULL,
    [fldPaymentAmount] money NULL,
    [fldPaymentCheckCreditCardNumber] nvarchar(50) NULL,
    [fldPaymentTypeID] int NULL,
    [fldPaymentDate] datetime NULL,
    [fldPaymentNote] nvarchar(max) NULL,
    [fldPaymentDeposited] bit NULL,
    [fldPaymentProjectID] int NULL,
    [fldPaymentCredit] bit NULL,
    [fldPaymentRetainer] bit NULL,
    [fldAddedToQB] bit NULL,
    [fldQBID] nvarchar(255) NULL,
    [fldQBHide] bit NULL,
    [fldQBErrorDescription] nvarchar(max) NULL,
    [fldAudit] nvarchar(max) NULL,
    [auth_code] nvarchar(max) NULL,
    [auth_response] nvarchar(max) NULL,
    [avs_code] nvarchar(50) NULL,
    [order_id] nvarchar(50) NULL,
    [reference_number] nvarchar(50) NULL,
    [error] nvarchar(max) NULL,
    [Last4] nvarchar(4) NULL,
    [ReturnedCheck] bit NULL,
    [PortalID] int NULL,
    [APXTransactionHistoryID] nvarchar(50) NULL,
    [APXVoidable] bit NULL,
    [APXVoidableLastCheck] datetime NULL,
    [APXPaymentMethodID] nvarchar(50) NULL,
    [APXMerchantProfileID] nvarchar(50) NULL,
    [PortalLinkIDs] nvarchar(max) NULL,
    [isPayNow] bit NULL,
    [QBOId] nvarchar(100) NULL,
    [QBOSyncToken] nvarchar(100) NULL,
    [Portal2LinkIDs] nvarchar(max) NULL,
    [APXScheduleIdentifier] nvarchar(max) NULL,
    [QBOHide] bit NULL,
    [surchargeFee] money NULL,
    [OriginalPaymentContactID] int NULL
)
GO

CREATE TABLE [dbo].[tblPaymentInvoice] (
    [fldPaymentInvoiceID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Portal2ID] int NULL,
    [PortalID] int NULL,
    [fldDebitMemoID] int NULL,
    [fldPIAmount] float NULL,
    [fldPICreditMemoID] int NULL,
    [fldPIDate] datetime NULL,
    [fldPIInclude] bit NULL,
    [fldPIInvoiceID] int NULL,
    [fldPIPaymentID] int NULL
)
GO

CREATE TABLE [dbo].[tblPortalPaymentConflicts] (
    [fldPortalPaymentConflictID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldPortalPaymentID] int NULL
)
GO

CREATE TABLE [dbo].[tblProject] (
    [fldProjectID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [NoAssignmentTimeCardPrompts] bit NULL,
    [NotUnprocessedActivityListDays] int NULL,
    [NotUnprocessedPopupDays] int NULL,
    [PortalID] int NULL,
    [StaffInChargeID] int NULL,
    [UseProjectFeeInBudget] bit NULL,
    [fldActivityListDeliveryRedAlert] int NULL,
    [fldActivityListDeliveryYellowAlert] int NULL,
    [fldActualRetailDollars] float NULL,
    [fldCostAlertRedDismissed] bit NULL,
    [fldCostAlertYellowDismissed] bit NULL,
    [fldCreatedDate] datetime NULL,
    [fldCreatedDateTime] datetime NULL,
    [fldCurrentStatusCreatedByID] int NULL,
    [fldCurrentStatusLocationID] int NULL,
    [fldCurrentStatusRepID] int NULL,
    [fldDeliveryAlertRedDismissed] bit NULL,
    [fldDeliveryAlertYellowDismissed] bit NULL,
    [fldEstimateRetailDollars] float NULL,
    [fldHoursAlertRedDismissed] bit NULL,
    [fldHoursAlertYellowDismissed] bit NULL,
    [fldLastYearCost] float NULL,
    [fldLastYearDeliveryDifference] int NULL,
    [fldLastYearFee] float NULL,
    [fldLastYearHours] float NULL,
    [fldLastYearProjectID] int NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldPriceAlertRedDismissed] bit NULL,
    [fldPriceAlertYellowDismissed] bit NULL,
    [fldPriority] int NULL,
    [fldProjDesc] nvarchar(max) NULL,
    [fldProjecStatustNotUnprocessedTaskListOn] bit NULL,
    [fldProjecStatustUnprocessedTaskListOn] bit NULL,
    [fldProjecStatustUnprocessedTaskListValue] int NULL,
    [fldProject1stCustShippingID] int NULL,
    [fldProject1stExtention] bit NULL,
    [fldProject1stExtentionCustDate] datetime NULL,
    [fldProject1stExtentionDueDate] datetime NULL,
    [fldProject1stExtentionGovtDate] datetime NULL,
    [fldProject1stGovtShippingID] int NULL,
    [fldProject2ndCustShippingID] int NULL,
    [fldProject2ndExtention] bit NULL,
    [fldProject2ndExtentionCustDate] datetime NULL,
    [fldProject2ndExtentionDueDate] datetime NULL,
    [fldProject2ndExtentionGovtDate] datetime NULL,
    [fldProject2ndGovtShippingID] int NULL,
    [fldProjectActivityListRed] bit NULL,
    [fldProjectActivityListRedCost] float NULL,
    [fldProjectActivityListRedCostStaff] int NULL,
    [fldProjectActivityListRedHour] float NULL,
    [fldProjectActivityListRedPrice] float NULL,
    [fldProjectActivityListRedPriceStaff] int NULL,
    [fldProjectActivityListYellow] bit NULL,
    [fldProjectActivityListYellowCost] float NULL,
    [fldProjectActivityListYellowCostStaff] int NULL,
    [fldProjectActivityListYellowHour] float NULL,
    [fldProjectActivityListYellowPrice] float NULL,
    [fldProjectActivityListYellowPriceStaff] int NULL,
    [fldProjectActualDollars] float NULL,
    [fldProjectActualHours] float NULL,
    [fldProjectAlias] nvarchar(max) NULL,
    [fldProjectBudgetDollars] float NULL,
    [fldProjectBudgetHours] float NULL,
    [fldProjectCompleteDate] datetime NULL,
    [fldProjectCompleteRepID] int NULL,
    [fldProjectCompleted] bit NULL,
    [fldProjectContact] nvarchar(255) NULL,
    [fldProjectContactID] int NULL,
    [fldProjectCreatedByID] int NULL,
    [fldProjectCurrentStatusID] int NULL,
    [fldProjectCustDate] datetime NULL,
    [fldProjectCustShippingID] int NULL,
    [fldProjectDeliveryNote] nvarchar(max) NULL,
    [fldProjectDescriptionID] int NULL,
    [fldProjectDueDate] datetime NULL,
    [fldProjectEmployeeID] int NULL,
    [fldProjectGovtDate] datetime NULL,
    [fldProjectGovtShippingID] int NULL,
    [fldProjectNote] nvarchar(max) NULL,
    [fldProjectPopUpReminderRedCost] float NULL,
    [fldProjectPopUpReminderRedHour] float NULL,
    [fldProjectPopUpReminderRedPrice] float NULL,
    [fldProjectPopup] bit NULL,
    [fldProjectPopupReminderRed] bit NULL,
    [fldProjectPopupReminderYellow] bit NULL,
    [fldProjectPopupReminderYellowCost] float NULL,
    [fldProjectPopupReminderYellowHour] float NULL,
    [fldProjectPopupReminderYellowPrice] float NULL,
    [fldProjectPopupValue] int NULL,
    [fldProjectRateID] int NULL,
    [fldProjectReRunNumber] int NULL,
    [fldProjectReceivedDate] datetime NULL,
    [fldProjectReminderOn] bit NULL,
    [fldProjectReminderValue] int NULL,
    [fldProjectStatusNotUnprocessedPopupOn] bit NULL,
    [fldProjectStatusUnprocessedPopupOn] bit NULL,
    [fldProjectStatusUnprocessedPopupValue] int NULL,
    [fldProjectType] int NULL,
    [fldProjectYear] int NULL,
    [fldPromisedDate] datetime NULL,
    [fldReminderDeliveryRedAlert] int NULL,
    [fldReminderDeliveryYellowAlert] int NULL,
    [fldStaff1st] int NULL,
    [fldStaff2nd] int NULL,
    [fldStaff3rd] int NULL,
    [fldStaffEstimateHours] float NULL,
    [fldYear] int NULL,
    [fldProject1stExtensionDueDate] datetime NULL,
    [fldProject2ndExtensionDueDate] datetime NULL,
    [fldProjectEstimate1stQuarterDueDate] datetime NULL,
    [fldProjectEstimate2ndQuarterDueDate] datetime NULL,
    [fldProjectEstimate3rdQuarterDueDate] datetime NULL,
    [fldProjectEstimate4thQuarterDueDate] datetime NULL,
    [fldProjectLocationID] int NULL
)
GO

CREATE TABLE [dbo].[tblProjectAssignStaff] (
    [fldProjectAssignStaffID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldProjectID] int NULL,
    [fldEmployeeID] int NULL,
    [fldStaffBudgetHours] float NULL,
    [fldStaffBudgetDollars] float NULL,
    [fldEstimateRetailDollars] float NULL
)
GO

CREATE TABLE [dbo].[tblProjectDescriptions] (
    [fldProjectID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ProjectDesc] nvarchar(max) NULL,
    [fldProjectAlias] nvarchar(max) NULL,
    [fldProjectContactID] int NULL,
    [fldProjectYear] int NULL,
    [fldProjectCompleted] bit NULL,
    [fldProjectDescription] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[tblProjectDescriptionStatusRelationships] (
    [fldProjectStatusRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldProjectDescriptionID] int NULL,
    [fldProjectStatusID] int NULL,
    [fldSortOrder] int NULL
)
GO

CREATE TABLE [dbo].[tblProjectGroupRelationship] (
    [fldProjectGroupRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldProjectDescriptionID] int NULL,
    [fldProjectGroupID] int NULL
)
GO

CREATE TABLE [dbo].[tblProjectNotes] (
    [fldProjectNoteID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ActivityListEmployeeID] int NULL,
    [Done] bit NULL,
    [IsReadOnly] bit NULL,
    [IsResult] bit NULL,
    [ReminderOn] bit NULL,
    [ReminderUnit] int NULL,
    [ReminderValue] int NULL,
    [Results] nvarchar(max) NULL,
    [Rollover] bit NULL,
    [SentBy] int NULL,
    [SentToTimeCard] bit NULL,
    [Subject] nvarchar(max) NULL,
    [fldProjectNoteDate] datetime NULL,
    [fldProjectNoteEmployeeID] int NULL,
    [fldProjectNoteEstimate] bit NULL,
    [fldProjectNotePrint] bit NULL,
    [fldProjectNoteProjectID] int NULL,
    [fldProjectNoteText] nvarchar(max) NULL,
    [fldProjectNoteTime] datetime NULL
)
GO

CREATE TABLE [dbo].[tblProjectRate] (
    [fldProjectRateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblProjectSession] (
    [fldProjectSessionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblProjectStatus] (
    [fldStatusID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BudgetRate] float NULL,
    [CanAssign] bit NULL,
    [CostDollars] float NULL,
    [ModifiedByID] int NULL,
    [ModifiedDate] datetime NULL,
    [OriginalTimeEstimate] float NULL,
    [WorkCodeID] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldPriority] int NULL,
    [fldSentToTimeCard] bit NULL,
    [fldStatusActualDollars] float NULL,
    [fldStatusBeginDate] datetime NULL,
    [fldStatusBeginTime] datetime NULL,
    [fldStatusBudgetDollars] float NULL,
    [fldStatusBudgetHours] float NULL,
    [fldStatusCaseFlag] bit NULL,
    [fldStatusCompleted] bit NULL,
    [fldStatusCompletedBy] int NULL,
    [fldStatusCompletedDate] datetime NULL,
    [fldStatusCreatedByID] int NULL,
    [fldStatusDescriptionID] int NULL,
    [fldStatusEmployeeID] int NULL,
    [fldStatusEndDate] datetime NULL,
    [fldStatusEndTime] datetime NULL,
    [fldStatusLocationID] int NULL,
    [fldStatusNote] nvarchar(max) NULL,
    [fldStatusPopup] bit NULL,
    [fldStatusPopupValue] int NULL,
    [fldStatusReminderOn] bit NULL,
    [fldStatusReminderUnit] int NULL,
    [fldStatusReminderValue] int NULL,
    [fldStatusReturnVersion] nvarchar(255) NULL,
    [fldStatusTimeActual] float NULL,
    [fldStatusTimeEstimate] float NULL,
    [fldStatusXerox] bit NULL
)
GO

CREATE TABLE [dbo].[tblProjectStatusRelation] (
    [fldID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldProjectID] int NULL,
    [fldProjectStatusID] int NULL
)
GO

CREATE TABLE [dbo].[tblRelationships] (
    [fldRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldContact1] int NULL,
    [fldContact2] int NULL,
    [fldRelationshipTypeID] int NULL
)
GO

CREATE TABLE [dbo].[tblReports] (
    [ReportID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LevelOfDetail] int NULL,
    [ReportCategory] int NULL,
    [ReportName] nvarchar(255) NULL,
    [ReportType] int NULL
)
GO

CREATE TABLE [dbo].[tblRetainerRequest] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Amount] float NULL,
    [ContactID] int NULL,
    [Description] nvarchar(max) NULL,
    [PayNowExpiryDate] datetime NULL,
    [PayNowIsCanceled] bit NULL,
    [PayNowIsPaid] bit NULL,
    [PayNowIssueDate] datetime NULL,
    [PayNowLastSent] datetime NULL,
    [PayNowLink] nvarchar(max) NULL,
    [PayNowPaymentDate] datetime NULL,
    [PayNowSurchargeApplied] bit NULL,
    [PayNowToken] nvarchar(max) NULL,
    [PaymentID] int NULL
)
GO

CREATE TABLE [dbo].[tblSchedule] (
    [fldScheduleID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldScheduleBegin] datetime NULL,
    [fldScheduleCancelled] bit NULL,
    [fldScheduleCompleted] bit NULL,
    [fldScheduleCompletedDate] datetime NULL,
    [fldScheduleContactID] int NULL,
    [fldScheduleDate] datetime NULL,
    [fldScheduleEmployeeID] int NULL,
    [fldScheduleMultipleID] int NULL,
    [fldScheduleProjectID] int NULL,
    [fldScheduleRepeatID] int NULL,
    [fldScheduleTypeID] int NULL,
    [fldScheduleEnd] datetime NULL,
    [fldScheduleDurationHr] int NULL,
    [fldScheduleDurationMin] int NULL,
    [IsAllDay] bit NULL,
    [fldSchedulePopup] bit NULL,
    [fldSchedulePopupUnit] int NULL,
    [fldSchedulePopupValue] int NULL,
    [fldPriority] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldScheduleNotes] nvarchar(max) NULL,
    [fldScheduleResults] nvarchar(max) NULL,
    [fldDisplayAs] nvarchar(255) NULL,
    [fldScheduleConfirmed] bit NULL,
    [fldLocation] int NULL,
    [fldContactName] nvarchar(255) NULL,
    [fldScheduleMaker] int NULL,
    [fldScheduleBeginTime] datetime NULL,
    [fldScheduleEndTime] datetime NULL,
    [fldPhoneNumber] nvarchar(255) NULL,
    [fldScheduleTypeColor] int NULL,
    [fldScheduleStatusID] int NULL,
    [fldWorkCodeID] int NULL,
    [fldSchedulePersonal] bit NULL,
    [fldPrintClientReminder] bit NULL,
    [fldScheduleRecur] bit NULL,
    [fldScheduleRecurValue] int NULL,
    [fldScheduleReminderOn] bit NULL,
    [fldScheduleReminderUnit] int NULL,
    [fldScheduleReminderValue] int NULL,
    [fldScheduleReminderTime] datetime NULL,
    [fldScheduleConfirmedDateTime] datetime NULL,
    [fldScheduleConfirmationCall] bit NULL,
    [fldScheduleCompletedTime] datetime NULL,
    [fldScheduleCompletedStaffID] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldCreatedTime] datetime NULL,
    [fldModifiedBy] int NULL,
    [fldBudgetHours] float NULL,
    [fldArrival] bit NULL,
    [PortalRequestID] int NULL
)
GO

CREATE TABLE [dbo].[tblScheduleMultiple] (
    [fldScheduleMultipleID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [IsAllDay] bit NULL,
    [fldContactID] int NULL,
    [fldContactName] nvarchar(255) NULL,
    [fldCreatedBy] int NULL,
    [fldCreationDate] datetime NULL,
    [fldDisplayAs] nvarchar(255) NULL,
    [fldDurationHr] int NULL,
    [fldDurationMin] int NULL,
    [fldEndDate] datetime NULL,
    [fldNotes] nvarchar(max) NULL,
    [fldPersonal] bit NULL,
    [fldPopup] bit NULL,
    [fldPrintClientReminder] bit NULL,
    [fldProjectID] int NULL,
    [fldRemindEveryDay] bit NULL,
    [fldReminderOn] bit NULL,
    [fldReminderTime] datetime NULL,
    [fldReminderUnit] int NULL,
    [fldReminderValue] int NULL,
    [fldScheduleTypeID] int NULL,
    [fldStartDate] datetime NULL,
    [fldTime] datetime NULL
)
GO

CREATE TABLE [dbo].[tblScheduleMultipleStaff] (
    [fldScheduleMultipleStaffID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldScheduleMultipleID] int NULL,
    [fldStaffID] int NULL
)
GO

CREATE TABLE [dbo].[tblScheduleRepeat] (
    [fldScheduleRepeatID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [IsAllDay] bit NULL,
    [fldCreatedDate] datetime NULL,
    [fldCreatedStaffID] int NULL,
    [fldDisplayAs] nvarchar(255) NULL,
    [fldLocationID] int NULL,
    [fldScheduleContactID] int NULL,
    [fldScheduleEmployeeID] int NULL,
    [fldScheduleProjectID] int NULL,
    [fldScheduleTypeID] int NULL,
    [fldStatusID] int NULL,
    [fldWorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[tblStorage] (
    [fldStorageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblStorageCheckout] (
    [fldStorageCheckoutID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblStorageGroup] (
    [fldStorageGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblStorageHistory] (
    [fldStorageHistoryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[tblTimeCard] (
    [fldTimeCardID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ApportionedDiscount] float NULL,
    [LineItemID] int NULL,
    [OverrideDollars] float NULL,
    [OverrideHrs] float NULL,
    [TimeCardActualTime] float NULL,
    [fldCreatedBy] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldEventStatusID] int NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldOverRideDate] datetime NULL,
    [fldProjectStatusID] int NULL,
    [fldStatusID] int NULL,
    [fldTimeCardBillable] bit NULL,
    [fldTimeCardBillableRate] float NULL,
    [fldTimeCardBillableTime] float NULL,
    [fldTimeCardContactID] int NULL,
    [fldTimeCardDate] datetime NULL,
    [fldTimeCardEmployeeID] int NULL,
    [fldTimeCardEndTime] datetime NULL,
    [fldTimeCardExpense] bit NULL,
    [fldTimeCardInvoiceCodeID] int NULL,
    [fldTimeCardInvoiceID] int NULL,
    [fldTimeCardInvoiced] bit NULL,
    [fldTimeCardMarkUpDollars] float NULL,
    [fldTimeCardMarkUpHrs] float NULL,
    [fldTimeCardMileage] bit NULL,
    [fldTimeCardNote] nvarchar(max) NULL,
    [fldTimeCardPayPeriod] datetime NULL,
    [fldTimeCardProjectID] int NULL,
    [fldTimeCardSource] int NULL,
    [fldTimeCardSourceID] int NULL,
    [fldTimeCardStaffCost] float NULL,
    [fldTimeCardStaffRate] float NULL,
    [fldTimeCardStartTime] datetime NULL,
    [fldTimeCardTotalTime] float NULL,
    [fldTimeCardWorkCodeID] int NULL,
    [qbEditSequence] nvarchar(255) NULL,
    [qbTxnID] nvarchar(255) NULL,
    [qbTxnNumber] int NULL
)
GO

CREATE TABLE [dbo].[tblTimeCardExpense] (
    [fldTCExpenseID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [IsTaxable] bit NULL,
    [fldTCExpenseAmount] money NULL,
    [fldTCExpenseBillable] bit NULL,
    [fldTCExpenseCodeID] int NULL,
    [fldTCExpenseDesc] nvarchar(max) NULL,
    [fldTCExpenseInvoiceCodeID] int NULL,
    [fldTCExpenseMarkupAmt] float NULL,
    [fldTCExpenseMarkupDate] datetime NULL,
    [fldTCExpenseReimburse] bit NULL,
    [fldTCExpenseTimeCardID] int NULL
)
GO

CREATE TABLE [dbo].[tblTimeCardMileage] (
    [fldTCMileageID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldTCMileageTimeCardID] int NULL,
    [fldTCMileageTotal] float NULL,
    [fldTCMileageBillable] bit NULL,
    [fldTCMileageReimburse] bit NULL,
    [IsTaxable] bit NULL
)
GO

CREATE TABLE [dbo].[tblToDos] (
    [fldToDoID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [IsArchived] bit NULL,
    [IsCalendarReminder] bit NULL,
    [IsDeleted] bit NULL,
    [IsDirty] bit NULL,
    [IsPrivate] bit NULL,
    [RecurOn] bit NULL,
    [RecurUnit] int NULL,
    [RecurValue] int NULL,
    [ShowOnCalendar] bit NULL,
    [UniqueID] int NULL,
    [fldActivityUnit] int NULL,
    [fldActivityValue] int NULL,
    [fldActualHours] float NULL,
    [fldAudit] nvarchar(max) NULL,
    [fldBudgetHours] float NULL,
    [fldCompletedTime] datetime NULL,
    [fldCreatedBy] int NULL,
    [fldCreatedDate] datetime NULL,
    [fldCreatedTime] datetime NULL,
    [fldEventTypeID] int NULL,
    [fldHistoryID] int NULL,
    [fldModifiedBy] int NULL,
    [fldModifiedDate] datetime NULL,
    [fldOutlookDirty] bit NULL,
    [fldOutlookEntryID] nvarchar(max) NULL,
    [fldOutlookLastModified] datetime NULL,
    [fldPhoneNumber] nvarchar(255) NULL,
    [fldSentToTimeCard] bit NULL,
    [fldStartTime] datetime NULL,
    [fldStopTime] datetime NULL,
    [fldToDoCompleted] bit NULL,
    [fldToDoCompletedStaffID] int NULL,
    [fldToDoContactID] int NULL,
    [fldToDoCreatedByID] int NULL,
    [fldToDoCreatedStaffID] int NULL,
    [fldToDoDate] datetime NULL,
    [fldToDoDateCompleted] datetime NULL,
    [fldToDoEditedDateTime] datetime NULL,
    [fldToDoEditedStaffID] int NULL,
    [fldToDoEmployeeID] int NULL,
    [fldToDoFor] nvarchar(max) NULL,
    [fldToDoMaker] int NULL,
    [fldToDoNew] bit NULL,
    [fldToDoNotes] nvarchar(max) NULL,
    [fldToDoPopup] bit NULL,
    [fldToDoPriority] int NULL,
    [fldToDoProjectID] int NULL,
    [fldToDoRecuring] bit NULL,
    [fldToDoReminderDateTime] datetime NULL,
    [fldToDoReminderOn] bit NULL,
    [fldToDoReminderUnit] int NULL,
    [fldToDoReminderValue] int NULL,
    [fldToDoResults] nvarchar(max) NULL,
    [fldToDoSubject] nvarchar(max) NULL,
    [fldToDoTime] datetime NULL,
    [RecurToDoID] int NULL,
    [fldToDoDueDate] datetime NULL
)
GO

CREATE TABLE [dbo].[tblWorkCodeDeptRelationships] (
    [fldWorkCodeDeptRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldWorkCodeDeptID] int NULL,
    [fldWorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[tblWorkCodeGroupRelationships] (
    [fldWorkCodeGroupRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldWorkCodeGroupID] int NULL,
    [fldWorkCodeID] int NULL
)
GO

CREATE TABLE [dbo].[valtblBillingTiers] (
    [fldBillingTierID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valTblBusinessRelationships] (
    [fldBusinessRelationshipID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldBusinessRelationshipDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblComputerLogins] (
    [fldLoginID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldLoginName] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblComputerNames] (
    [fldComputerID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldComputerName] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblContactCustom1] (
    [fldCustomID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valTblContactCustom2] (
    [fldCustomID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valtblContactCustom5] (
    [fldCustomID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldCustomDescription] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[valTblContactTypes] (
    [fldContactTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldContactType] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblCountries] (
    [fldCountryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCountryName] nvarchar(255) NULL,
    [SortOrder] float NULL,
    [fldAddressOrder] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[valTblEntityTypes] (
    [fldEntityTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldEntityType] nvarchar(255) NULL,
    [fldEntityTypeDesc] nvarchar(255) NULL,
    [fldEntityTypeNumber] int NULL,
    [fldEntityTypeType] int NULL,
    [fldisIndividual] bit NULL
)
GO

CREATE TABLE [dbo].[valtblEventStatuses] (
    [fldEventStatusID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCancelEvent] bit NULL,
    [fldChargeClient] bit NULL,
    [fldCurrent] bit NULL,
    [fldDescription] nvarchar(max) NULL,
    [fldPayStaff] bit NULL,
    [fldStatusCode] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblFamilyRelationships] (
    [fldFamilyRelationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldFamilyRelationDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblFileType] (
    [fldFileTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldFileTypeDescription] nvarchar(50) NULL,
    [fldCurrent] bit NULL,
    [fldFileTypeNumber] int NULL,
    [fldDocumentArchiveMonthInterval] int NULL,
    [fldDocumentArchiveYearInterval] int NULL,
    [SortOrder] float NULL,
    [NumberSortOrder] float NULL,
    [IsPrivate] bit NULL,
    [PrivateList] nvarchar(max) NULL,
    [PortalID] int NULL
)
GO

CREATE TABLE [dbo].[valTblGLAccounts] (
    [fldGLID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldGLDescription] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[valTblHolidays] (
    [fldHolidayID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BackgroundImage] varbinary(max) NOT NULL DEFAULT 0,
    [fldHolidayCategory] int NULL,
    [fldHolidayDate] datetime NULL,
    [fldHolidayDay] int NULL,
    [fldHolidayMonth] int NULL,
    [fldHolidayName] nvarchar(255) NULL,
    [fldHolidayShow] bit NULL,
    [fldHolidayType] int NULL,
    [fldHolidayWeek] int NULL
)
GO

CREATE TABLE [dbo].[valTblIndustry] (
    [fldIndustryID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldIndustry] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[valTblInvoiceClosings] (
    [fldInvoiceClosingID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceClosing] nvarchar(50) NULL,
    [fldInvoiceClosingTitle] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblInvoiceCode] (
    [fldInvoiceCodeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceCode] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblInvoiceHeadings] (
    [fldInvoiceHeadingID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valTblInvoiceStatus] (
    [fldInvoiceStatusID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldInvoiceStatusDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblLocation] (
    [fldLocationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCapacity] int NULL,
    [fldCurrent] bit NULL,
    [fldLocationDesc] nvarchar(255) NULL,
    [fldLocationType] int NULL,
    [fldSortOrder] float NULL
)
GO

CREATE TABLE [dbo].[valTblPaymentType] (
    [fldPaymentTypeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldPaymentCreditCard] bit NULL,
    [fldPaymentTypeDesc] nvarchar(255) NULL,
    [QBListID] nvarchar(255) NULL,
    [QBOId] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblPayPeriods] (
    [fldPayPeriodID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldPayPeriodDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblProductLines] (
    [fldProductLineID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldProductLine] nvarchar(50) NULL
)
GO

CREATE TABLE [dbo].[valTblProfessions] (
    [fldProfessionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldProfession] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblProjectDescriptions] (
    [fldProjectDescID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldProjectDescription] nvarchar(255) NULL,
    [fldProjectDescType] int NULL,
    [fldProjectDescDueDateCount] int NULL,
    [fldProjectDescFirstDueDateMonths] float NULL,
    [fldProjectDescFirstDueDateDays] int NULL,
    [fldProjectDescSecondDueDateMonths] float NULL,
    [fldProjectDescSecondDueDateDays] int NULL,
    [fldProjectDescThirdDueDateMonths] float NULL,
    [fldProjectDescThirdDueDateDays] int NULL,
    [fldProjectDescEstimateCount] int NULL,
    [fldProjectDesc1stEstimateMonths] int NULL,
    [fldProjectDesc1stEstimateDays] int NULL,
    [fldProjectDesc2ndEstimateMonths] int NULL,
    [fldProjectDesc2ndEstimateDays] int NULL,
    [fldProjectDesc3rdEstimateMonths] int NULL,
    [fldProjectDesc3rdEstimateDays] int NULL,
    [fldProjectDesc4thEstimateMonths] int NULL,
    [fldProjectDesc4thEstimateDays] int NULL,
    [fldCurrent] bit NULL,
    [fldKey] nvarchar(50) NULL,
    [bolTaxProject] bit NULL,
    [lngReoccurValue] int NULL,
    [fldUseFYE] bit NULL,
    [fldSkipDaysOff] int NULL,
    [fldTaxYearFlag] bit NULL,
    [fldUseOffsets] bit NULL,
    [fldProjectUseStatusGroups] bit NULL,
    [fldProjectEnforceStatusOrder] bit NULL,
    [fldProjectAllowMultipleStatuses] bit NULL,
    [fldProjectCreateStatusGroups] bit NULL,
    [fldProjectDefaultStatusID] int NULL,
    [fldProjectStatusOptionsSource] int NULL,
    [fldDefaultBudgetHours] int NULL,
    [fldDefaultBudgetDollars] money NULL,
    [fldDefaultBudgetFee] money NULL,
    [fldDefaultWorkCodeID] int NULL,
    [fldAutoFillStatusBegin] bit NULL,
    [SSMA_TimeStamp] rowversion NOT NULL,
    [fldBillingDesc] nvarchar(max) NULL,
    [fldUseProjectBilling] bit NULL,
    [fldQBListID] nvarchar(100) NULL,
    [fldQBErrorDescription] nvarchar(max) NULL,
    [fldQBDirty] bit NULL,
    [DefaultProjectPriority] int NULL,
    [UseDeadlineReminders] bit NULL,
    [KeepPreviousStaff] bit NULL,
    [RolloverAutomatically] bit NULL,
    [RolloverProject] bit NULL,
    [SortOrder] float NULL,
    [AutoPopulatePromisedDate] bit NULL,
    [AutoPopulatePromisedDateDays] int NULL,
    [AutoPopulatePromisedDatePeriod] int NULL,
    [CompleteProjectOnLastAssignment] bit NULL,
    [AlwaysUseThisDate] bit NULL,
    [UseProjectBudgets] bit NULL,
    [AddToActivityList] bit NULL,
    [ActivityListInterval] int NULL,
    [fldAutoAssignStatusEndDate] bit NULL,
    [PromptIfAssignedAfterDue] bit NULL,
    [AssignmentRequiredBeforeCompletion] int NULL,
    [AutoAddExpenseItems] bit NULL,
    [ExpenseXML] nvarchar(max) NULL,
    [ExpenseTimeCardNote] nvarchar(max) NULL,
    [ProjectAddToActivityListValue] int NULL,
    [AddProjectToActivityList] bit NULL,
    [ProjectPopupReminders] bit NULL,
    [ProjectPopupReminderValue] int NULL,
    [UnprocessedTaskListOn] bit NULL,
    [UnprocessedTaskListValue] int NULL,
    [UnprocessedPopupOn] bit NULL,
    [UnprocessedPopupValue] int NULL,
    [DefaultStatusPopupOn] bit NULL,
    [DefaultStatusPopupValue] int NULL
)
GO

CREATE TABLE [dbo].[valtblProjectGroups] (
    [fldProjectGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valTblProjectStatuses] (
    [fldProjectStatusDescID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [AllowViewOnPortal] bit NULL,
    [fldCurrent] bit NULL,
    [fldDefaultStatusWorkCodeID] int NULL,
    [fldProjectStatusDesc] nvarchar(255) NULL,
    [fldSortOrder] float NULL,
    [LacerteID] int NULL
)
GO

CREATE TABLE [dbo].[valTblReminderUnits] (
    [fldReminderUnitID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldReminderUnitDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblScheduleColor] (
    [fldScheduleColorID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldScheduleColorDescription] nvarchar(150) NULL,
    [fldScheduleColorNumber] int NULL,
    [fldCurrent] bit NULL,
    [fldPortalEventsCategoryID] int NULL,
    [fldPortalAction] int NULL,
    [TelerikColorID] int NULL,
    [fldAutoRecur] bit NULL,
    [fldSortOrder] float NULL,
    [WorkCodeID] int NULL,
    [ScheduleOnly] bit NULL,
    [ExcludeSchedule] bit NULL,
    [Private] bit NULL,
    [PrivateStaffID] nvarchar(max) NULL,
    [PermanentNote] bit NULL,
    [fldShowOnPortal] bit NULL,
    [LongDescription] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblShippingMethods] (
    [fldShippingMethodId] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldShippingMethodDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblStates] (
    [StateID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [State/Province] nvarchar(30) NULL,
    [StateName] nvarchar(255) NULL,
    [NeedsAttention] bit NULL,
    [CountryID] int NULL
)
GO

CREATE TABLE [dbo].[valTblStorageLocation2] (
    [fldStorageLocationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valTblStorageLocation21] (
    [fldStorageLocationID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valtblStorageStatus] (
    [fldStorageStatusID] int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO

CREATE TABLE [dbo].[valtblTaxRegions] (
    [fldRegionID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldPrimarySalesTax] real NULL,
    [fldRegionDesc] nvarchar(255) NULL,
    [fldSecondarySalesTax] real NULL,
    [fldUseSecondaryTax] bit NULL,
    [QBOId] nvarchar(255) NULL,
    [QBPrimaryTaxRegionRef] nvarchar(255) NULL,
    [QBSecondaryTaxRegionRef] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblTimeCardExpenseCode] (
    [fldTCExpenseCodeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldTCExpenseCodeDesc] nvarchar(50) NULL,
    [fldTCExpenseCodeCostPerUnit] money NULL,
    [fldCurrent] bit NULL,
    [fldQBDescription] nvarchar(255) NULL,
    [fldQBLiabilityAccountDesc] nvarchar(255) NULL,
    [fldQBLiabilityAccount] nvarchar(50) NULL,
    [fldQBExpenseAccountDesc] nvarchar(255) NULL,
    [fldQBExpenseAccount] nvarchar(50) NULL,
    [fldQBListID] nvarchar(50) NULL,
    [fldQBErrorDescription] nvarchar(255) NULL,
    [fldQBEditSequence] nvarchar(100) NULL,
    [QBOId] nvarchar(100) NULL,
    [QBOSyncToken] nvarchar(100) NULL,
    [QBOExpenseAccount] nvarchar(max) NULL,
    [QBOLiabilityAccount] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[valTblTitle] (
    [fldTitleID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldCurrent] bit NULL,
    [fldTitle] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valTblWorkCodeDepts] (
    [fldWCDeptID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldWCDeptDesc] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[valtblWorkCodeGroups] (
    [fldWorkCodeGroupID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldBillingDesc] nvarchar(255) NULL,
    [fldWorkCodeDepartmentID] int NULL,
    [fldWorkCodeGroupDescription] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[valTblWorkCodes] (
    [fldWorkCodeID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [fldARAccount] nvarchar(255) NULL,
    [fldChargeClient] bit NULL,
    [fldCreatedDate] datetime NULL,
    [fldCurrent] bit NULL,
    [fldIsTaxable] bit NULL,
    [fldModifiedDate] datetime NULL,
    [fldPaidTimeOff] bit NULL,
    [fldPayStaff] bit NULL,
    [fldQBAccount] nvarchar(255) NULL,
    [fldQBAccountDescription] nvarchar(max) NULL,
    [fldQBCostAccount] nvarchar(255) NULL,
    [fldQBCostAccountDescription] nvarchar(max) NULL,
    [fldQBDescription] nvarchar(max) NULL,
    [fldQBDirty] bit NULL,
    [fldQBEditSequence] nvarchar(255) NULL,
    [fldQBErrorDescription] nvarchar(max) NULL,
    [fldQBErrorNumber] int NULL,
    [fldQBListID] nvarchar(255) NULL,
    [fldQuickBooksClassListID] nvarchar(255) NULL,
    [fldSingleUnit] bit NULL,
    [fldSortOrder] float NULL,
    [fldUnitID] int NULL,
    [fldUnitPrice] float NULL,
    [fldWorkCodeDesc] nvarchar(255) NULL,
    [fldWorkCodeLongDescription] nvarchar(max) NULL,
    [fldWorkCodeNumeric] nvarchar(50) NULL,
    [fldWorkCodeNumericSort] float NULL,
    [qbHourlyListID] nvarchar(255) NULL,
    [QBOExpenseAccount] nvarchar(255) NULL,
    [QBOId] nvarchar(255) NULL,
    [QBOIncomeAccount] nvarchar(255) NULL,
    [QBOSyncToken] nvarchar(max) NULL,
    [qbSalaryListID] nvarchar(255) NULL
)
GO

CREATE TABLE [dbo].[VOIPSettings] (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [EmployeeID] int NULL,
    [VOIPSystemID] int NULL,
    [VOIPSystemSettings] nvarchar(max) NULL
)
GO

CREATE TABLE [dbo].[XeroMappings] (
    [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [XeroID] nvarchar(40) NULL,
    [ItemID] int NULL,
    [TypeID] int NULL,
    [LastModified] datetime NULL,
    [Name] nvarchar(150) NULL
)
GO

CREATE PROCEDURE dbo.GetProjectsMgr @ProjectIDs nvarchar(max) = NULL
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE @ProjectIDs IS NULL
     OR ',' + @ProjectIDs + ',' LIKE '%,' + CAST(p.fldProjectID AS varchar(12)) + ',%'
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByCompleted @Completed bit
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE ISNULL(p.fldProjectCompleted, 0) = ISNULL(@Completed, 0)
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByContact @ContactID int, @IncludeCompleted bit, @Year int
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE p.fldProjectContactID = @ContactID
    AND (ISNULL(@IncludeCompleted, 0) = 1 OR ISNULL(p.fldProjectCompleted, 0) = 0)
    AND (@Year IS NULL OR p.fldProjectYear = @Year)
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByContact2 @ContactID int, @IncludeCompleted bit, @UseBillToContact bit
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE (p.fldProjectContactID = @ContactID
         OR (ISNULL(@UseBillToContact, 0) = 1 AND p.fldProjectContactID IN
             (SELECT c.fldContactID FROM dbo.tblContacts c WHERE c.fldBillToContactID = @ContactID)))
    AND (ISNULL(@IncludeCompleted, 0) = 1 OR ISNULL(p.fldProjectCompleted, 0) = 0)
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByContactandCategory @ContactID int, @Year int, @CategoryID int
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE p.fldProjectContactID = @ContactID
    AND p.fldProjectYear = @Year
    AND p.fldProjectDescriptionID = @CategoryID
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByFilter @ProjDesc nvarchar(255), @ProjAlias nvarchar(255), @Year int, @ContactID int, @UsePartials bit
AS
  SELECT p.fldProjectID FROM dbo.tblProject p
  WHERE (ISNULL(@ProjDesc, '') = '' OR p.fldProjDesc = @ProjDesc
         OR (ISNULL(@UsePartials, 0) = 1 AND p.fldProjDesc LIKE '%' + @ProjDesc + '%'))
    AND (ISNULL(@ProjAlias, '') = '' OR p.fldProjectAlias = @ProjAlias
         OR (ISNULL(@UsePartials, 0) = 1 AND p.fldProjectAlias LIKE '%' + @ProjAlias + '%'))
    AND (ISNULL(@Year, 0) = 0 OR p.fldProjectYear = @Year)
    AND (ISNULL(@ContactID, 0) = 0 OR p.fldProjectContactID = @ContactID)
  ORDER BY p.fldProjDesc, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetProjectsMgrByCompletedDateRange @StartDate datetime, @EndDate datetime, @Completed bit
AS
  SELECT p.* FROM dbo.tblProject p
  WHERE ISNULL(p.fldProjectCompleted, 0) = ISNULL(@Completed, 0)
    AND p.fldProjectCompleteDate BETWEEN @StartDate AND @EndDate
  ORDER BY p.fldProjectCompleteDate, p.fldProjectID
GO
CREATE PROCEDURE dbo.GetEventProjectIDsForPortal @ContactID int
AS
  SELECT p.fldProjectID FROM dbo.tblProject p WHERE p.fldProjectContactID = @ContactID
  UNION SELECT s.fldScheduleProjectID FROM dbo.tblSchedule s WHERE s.fldScheduleContactID = @ContactID AND ISNULL(s.fldScheduleProjectID, 0) <> 0
  UNION SELECT c.fldCallProjectID FROM dbo.tblCalls c WHERE c.fldContactID = @ContactID AND ISNULL(c.fldCallProjectID, 0) <> 0
  UNION SELECT t.fldToDoProjectID FROM dbo.tblToDos t WHERE t.fldToDoContactID = @ContactID AND ISNULL(t.fldToDoProjectID, 0) <> 0
  UNION SELECT d.fldDocumentProjectID FROM dbo.tblDocuments d WHERE d.fldDocumentCompanyID = @ContactID AND ISNULL(d.fldDocumentProjectID, 0) <> 0
GO
CREATE FUNCTION dbo.QuickFillAll() RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e WHERE ISNULL(e.fldDone, 0) = 0)
GO
CREATE FUNCTION dbo.QuickFillSavedSearches() RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e WHERE ISNULL(e.fldDone, 0) = 0 AND e.fldEventFrom = 'Saved Search')
GO
CREATE FUNCTION dbo.QuickFillCompleted() RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e WHERE ISNULL(e.fldDone, 0) = 1)
GO
CREATE FUNCTION dbo.QuickFillEmployee(@EmployeeIDs nvarchar(max), @Done bit) RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e
   WHERE ',' + @EmployeeIDs + ',' LIKE '%,' + CAST(e.fldEmployeeID AS varchar(12)) + ',%'
     AND ISNULL(e.fldDone, 0) = ISNULL(@Done, 0))
GO
CREATE FUNCTION dbo.QuickFillEventType(@EventType int, @EmployeeIDs nvarchar(max)) RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e
   WHERE e.fldEventTypeID = @EventType AND ISNULL(e.fldDone, 0) = 0
     AND ',' + @EmployeeIDs + ',' LIKE '%,' + CAST(e.fldEmployeeID AS varchar(12)) + ',%')
GO
CREATE FUNCTION dbo.QuickFill(@ContactID int, @ContactType int, @OrderBy int, @View int, @Descending bit, @ShowCompleted bit) RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e
   WHERE (@ContactID IS NULL OR e.fldContactID = @ContactID)
     AND (ISNULL(@ShowCompleted, 0) = 1 OR ISNULL(e.fldDone, 0) = 0))
GO
CREATE FUNCTION dbo.QuickFillFiltered(@EmployeeID int, @OrderBy int, @View int, @Descending bit, @ShowCompleted bit) RETURNS TABLE AS RETURN
  (SELECT e.fldEventID FROM dbo.tblCurrentEvents e
   WHERE e.fldEmployeeID = @EmployeeID
     AND (ISNULL(@ShowCompleted, 0) = 1 OR ISNULL(e.fldDone, 0) = 0))
GO
CREATE VIEW dbo.tblScheduleMultipleStaffs AS SELECT * FROM dbo.tblScheduleMultipleStaff
GO
