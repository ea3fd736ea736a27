/* database_tuning_001: indexes for the lookups of contacts and their people. */
CREATE NONCLUSTERED INDEX [IX_tblContacts_fldCompanyID] ON [dbo].[tblContacts] ([fldCompanyID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblContacts_fldBillingContactID] ON [dbo].[tblContacts] ([fldBillingContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblContacts_fldCompanyName] ON [dbo].[tblContacts] ([fldCompanyName] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblFamilyInfo_fldContactID] ON [dbo].[tblFamilyInfo] ([fldContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblAltContacts_fldContactID] ON [dbo].[tblAltContacts] ([fldContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_ContactInformation_ContactID] ON [dbo].[ContactInformation] ([ContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_CallerIndex_Phone] ON [dbo].[CallerIndex] ([Phone] ASC)
GO
