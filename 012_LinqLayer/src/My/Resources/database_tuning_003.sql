/* database_tuning_003: indexes for the lookups of time cards. */
CREATE NONCLUSTERED INDEX [IX_tblTimeCard_fldTimeCardEmployeeID_fldTimeCardDate] ON [dbo].[tblTimeCard] ([fldTimeCardEmployeeID] ASC, [fldTimeCardDate] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblTimeCard_fldTimeCardProjectID] ON [dbo].[tblTimeCard] ([fldTimeCardProjectID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblTimeCard_fldTimeCardInvoiceID] ON [dbo].[tblTimeCard] ([fldTimeCardInvoiceID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblTimeCard_fldTimeCardContactID] ON [dbo].[tblTimeCard] ([fldTimeCardContactID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblTimeCardExpense_fldTCExpenseTimeCardID] ON [dbo].[tblTimeCardExpense] ([fldTCExpenseTimeCardID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblTimeCardMileage_fldTCMileageTimeCardID] ON [dbo].[tblTimeCardMileage] ([fldTCMileageTimeCardID] ASC)
GO
