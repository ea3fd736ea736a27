Public Class BillingInvoiceTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceInvoiceInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.BillingEmailInvoice, templateData)
    End Function
End Class
