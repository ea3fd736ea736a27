/* database_tuning_006: indexes for the lookups of documents. */
CREATE NONCLUSTERED INDEX [IX_tblDocuments_fldDocumentCompanyID] ON [dbo].[tblDocuments] ([fldDocumentCompanyID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblDocuments_fldDocumentProjectID] ON [dbo].[tblDocuments] ([fldDocumentProjectID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblDocumentHistory_fldDocumentID] ON [dbo].[tblDocumentHistory] ([fldDocumentID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblDocumentReviews_fldDocumentID] ON [dbo].[tblDocumentReviews] ([fldDocumentID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblEmailLog_fldScheduleID] ON [dbo].[tblEmailLog] ([fldScheduleID] ASC)
GO
