' Builds Project lists from project rows joined to their descriptions, keeping rows with a
' positive PortalID and ordering by year, description, alias and due date. The first call uses the
' current data context; after that, InitialLoad is false, so later calls refresh it first.
Imports System.Data.SqlClient
Imports System.Data.Linq
Imports PortalServiceModel
Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)

    Function getProjectList(Optional org As Integer = 0) As List(Of Project)
        If Not InitialLoad Then
            RefreshDataContext()
        End If
        InitialLoad = False
        ' A positive org keeps only projects whose contact ID equals it; zero or a negative value
        ' falls through to the unfiltered query below.
        If org > 0 Then
            ' The inner join drops any project whose description ID has no matching description
            ' row.
            Dim iList = (From p In DB.tblProjects
                         Join pd In DB.valTblProjectDescriptions
                             On p.fldProjectDescriptionID Equals pd.fldProjectDescID
                         Where p.fldProjectContactID = org And p.PortalID > 0
                         Order By p.fldProjectYear, pd.fldProjectDescription, p.fldProjectAlias, p.fldProjectDueDate
                        Select p)

            Dim iL As New List(Of Project)

            For Each itm In iList
                iL.Add(New Project(itm))
            Next
            Return iL
        End If

        Dim iList2 = (From p In DB.tblProjects
                          Join pd In DB.valTblProjectDescriptions
                              On p.fldProjectDescriptionID Equals pd.fldProjectDescID
                          Where p.PortalID > 0
                          Order By p.fldProjectYear, pd.fldProjectDescription, p.fldProjectAlias, p.fldProjectDueDate
                         Select p)
        Dim iL2 As New List(Of Project)

        For Each itm In iList2
            iL2.Add(New Project(itm))
        Next
        Return iL2
    End Function

End Class
