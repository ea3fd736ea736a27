/* database_tuning_004: indexes for the lookups of invoices and payments. */
CREATE NONCLUSTERED INDEX [IX_tblInvoice_fldInvoiceContactID_fldInvoiceDate] ON [dbo].[tblInvoice] ([fldInvoiceContactID] ASC, [fldInvoiceDate] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblInvoice_fldInvoiceStatusID] ON [dbo].[tblInvoice] ([fldInvoiceStatusID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_InvoiceLineItems_InvoiceID] ON [dbo].[InvoiceLineItems] ([InvoiceID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblPayment_fldPaymentContactID_fldPaymentDate] ON [dbo].[tblPayment] ([fldPaymentContactID] ASC, [fldPaymentDate] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblPaymentInvoice_fldPIInvoiceID] ON [dbo].[tblPaymentInvoice] ([fldPIInvoiceID] ASC)
GO
CREATE NONCLUSTERED INDEX [IX_tblPaymentInvoice_fldPIPaymentID] ON [dbo].[tblPaymentInvoice] ([fldPIPaymentID] ASC)
GO
