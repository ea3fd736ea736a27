/* SetupDefaultMyCompanySettings: the invoice defaults of a new company ({0} is its fldCompanyID). */
UPDATE [dbo].[tblMyCompanyInfo] SET [fldInvoiceFontType] = 'Times New Roman', [fldInvoiceFontSize] = 12, [fldInvoiceBalanceIntervalSwitch] = 1,
    [fldInvoiceDefaultLevelofDetail] = 1, [fldInvoiceDefaultTypeNew] = 1
    WHERE [fldCompanyID] = {0}
