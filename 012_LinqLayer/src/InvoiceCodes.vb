''' <summary>
''' The time card invoice codes (tblTimeCard.fldTimeCardInvoiceCodeID) that the invoice run selects
''' on: the same codes as the SQL of InvoiceManager.BuildCompaniesToInvoiceTable (1 billable, 4 for
''' the non-billable run).
''' </summary>
Public Enum OTInvoiceCode
    Billable = 1
    Non_Billable = 4
End Enum
