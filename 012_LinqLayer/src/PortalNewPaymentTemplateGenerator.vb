' Builds the portal new-payment email with links to each payment's portal page. GenerateTemplate
' checks that payment_ids and payment_portal_ids are present, turns the portal IDs into relative
' links stored under "portalwebitemlink", then hands off to ProcessTemplate. Among the registered
' replacement steps is one that swaps the payment-details placeholder for those combined links.
Imports System.Collections.Generic
Imports System.Linq

Public Class PortalNewPaymentTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo, ReplacePortalPaymentInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        If Not templateData.ContainsKey("payment_ids") Then
            Throw New MissingFieldException("The payment_ids needs to be added in order to make this " & Me.GetType.ToString & " work.")
        End If

        If Not templateData.ContainsKey("payment_portal_ids") Then
            Throw New MissingFieldException("The payment_portal_ids needs to be added in order to make this " & Me.GetType.ToString & " work.")
        End If

        ' This must run before ProcessTemplate, because the payment replacement step throws if
        ' "portalwebitemlink" is missing.
        templateData.Add("portalwebitemlink", GenerateURLItems(templateData))

        Return ProcessTemplate(TemplateTypes.PortalNewPayment, templateData)
    End Function

    Private Shared Function ReplacePortalPaymentInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(ByVal s As String,
                        ByVal templateData As TemplateData,
                        ByVal forHTML As Boolean) As String

                   If Not templateData.ContainsKey("portalwebitemlink") Then
                       Throw New MissingFieldException("The portalwebitemlink key needs to be set to use ReplacePortalInvoiceInfo()")
                   End If

                   ' forHTML is passed on, letting the combined links differ between the HTML and
                   ' text bodies.
                   Dim finalLinks As String = GetCombinedLinks(templateData("portalwebitemlink"), forHTML)

                   Return s.Replace(EmailTemplateManager.PORTALPAYMENTDETAILSKEY, finalLinks)
               End Function
    End Function

    Private Function GenerateURLItems(ByVal data As TemplateData)
        Dim ids As IList(Of Integer) = data.ConvertToIntArray("payment_portal_ids")

        ' Each ID becomes a relative path, so IDs 5 and 9 give "payments/view/5" and
        ' "payments/view/9", in input order.
        Return ids.Select(Function(x) "payments/view/" & x).ToArray
    End Function
End Class
