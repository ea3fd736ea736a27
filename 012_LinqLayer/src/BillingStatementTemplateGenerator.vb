''' <summary>
''' Builds the billing statement email from the BillingEmailStatement template type after resolving
''' the ID and its type.
''' </summary>
Public Class BillingStatementTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBillingStatementInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        Return ProcessTemplate(TemplateTypes.BillingEmailStatement, templateData)
    End Function

    ''' <summary>
    ''' Supplies a replacement step that returns its input unchanged, so no billing-specific
    ''' placeholders are substituted; the constructor calls it without parentheses, which VB still
    ''' treats as a call.
    ''' </summary>
    Private Shared Function ReplaceBillingStatementInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(ByVal s As String, ByVal templateData As TemplateData, ByVal forHTML As Boolean) As String
                   Return s
               End Function
    End Function
End Class
