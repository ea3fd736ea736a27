' Builds the portal new-project email. GenerateTemplate requires project_portal_ids, converts them
' to relative project links stored as "portalwebitemlink", and then calls ProcessTemplate. The
' constructor registers the shared portal, portal-project and project replacement steps, in that
' order, and the portal-project step swaps the project-details placeholder for the combined links.
Imports System.Collections.Generic
Imports System.Linq

Public Class PortalNewProjectTemplateGenerator
    Inherits BaseTemplateGenerator

    Public Sub New()
        MyBase.New(ReplaceBasePortalInfo, ReplacePortalProjectInfo, ReplaceProjectInfo)
    End Sub

    Public Overrides Function GenerateTemplate(ID As Integer, ID_Type As String, templateData As TemplateData) As ITemplate
        templateData.ResolveIDType(ID, ID_Type)

        If Not templateData.ContainsKey("project_portal_ids") Then
            Throw New MissingFieldException("The project_portal_ids needs to be passed in to make this " & Me.GetType.ToString & " work.")
        End If

        ' Added before ProcessTemplate because the portal-project replacement step throws
        ' MissingFieldException when this key is absent.
        templateData.Add("portalwebitemlink", GenerateURLItems(templateData))

        Return ProcessTemplate(TemplateTypes.PortalNewProject, templateData)
    End Function

    Private Shared Function ReplacePortalProjectInfo() As Func(Of String, TemplateData, Boolean, String)
        Return Function(ByVal s As String,
                        ByVal templateData As TemplateData,
                        ByVal forHTML As Boolean) As String

                   If Not templateData.ContainsKey("portalwebitemlink") Then
                       Throw New MissingFieldException("The portalwebitemlink key needs to be set to use ReplacePortalInvoiceInfo()")
                   End If

                   Dim finalLinks As String = GetCombinedLinks(templateData("portalwebitemlink"), forHTML)

                   Return s.Replace(EmailTemplateManager.PORTALPROJECTDETAILSKEY, finalLinks)
               End Function
    End Function

    Private Function GenerateURLItems(ByVal data As TemplateData) As String()
        Dim ids As IList(Of Integer) = data.ConvertToIntArray("project_portal_ids")

        ' IDs 3 and 12 yield "projects/view/3" and "projects/view/12".
        Return ids.Select(Function(x) "projects/view/" & x).ToArray
    End Function
End Class
