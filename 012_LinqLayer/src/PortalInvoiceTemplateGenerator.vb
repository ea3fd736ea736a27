Imports System.Collections.Generic
Imports System.Linq

Public Class PortalInvoiceTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        ' Base portal, invoice link and invoice detail placeholders are all filled.
        MyBase.New(ReplaceBasePortalInfo, ReplacePortalInvoiceInfo, ReplaceInvoiceInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        If Not templateData.ContainsKey(TemplateData.InvoicePortalIDs_Key) Then
            Throw New MissingFieldException("The invoice_portal_ids needs to be passed in to make this " & Me.GetType.ToString & " work.")
        End If

        ' ReplacePortalInvoiceInfo reads this key, so it must be added before ProcessTemplate
        ' runs.
        templateData.Add("portalwebitemlink", GenerateURLItems(templateData))

        Return ProcessTemplate(TemplateTypes.PortalNewInvoice, templateData)
    End Function

    Private Shared Function ReplacePortalInvoiceInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(ByVal s As String,
                        ByVal templateData As TemplateData,
                        ByVal forHTML As Boolean) As String

                   If Not templateData.ContainsKey("portalwebitemlink") Then
                       Throw New MissingFieldException("The portalwebitemlink key needs to be set to use ReplacePortalInvoiceInfo()")
                   End If

                   Return s.Replace(EmailTemplateManager.PORTALINVOICEDETAILSKEY, GetCombinedLinks(templateData("portalwebitemlink"), forHTML))
               End Function
    End Function

    Private Function GenerateURLItems(ByVal data As TemplateData) As String()
        Dim ids As IList(Of Integer) = data.ConvertToIntArray(TemplateData.InvoicePortalIDs_Key)

        ' For example, ids 3 and 8 give "invoices/view/3" and "invoices/view/8".
        Return ids.Select(Function(x) "invoices/view/" & x).ToArray
    End Function
End Class
