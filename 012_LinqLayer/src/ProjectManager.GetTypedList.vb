' Gathers the distinct projects of one contact that have at least one document, through an inner
' join of projects to documents, so projects without documents never appear. Document year and
' file type are optional filters, where 0 means no filter, and results follow project year, then
' project description. The data context is refreshed before each query except the first one after
' InitialLoad is set.
Imports System.Web
Imports System.Data.Linq

Partial Public Class ProjectManager
    Inherits IRefreshableList(Of Project)
    Private Function GetTypedList(ByVal yearID As Integer, ByVal docType As Integer, ByVal contID As Integer) As List(Of Project)
        ' The first call uses the context as it was already loaded, and clearing the flag
        ' afterwards makes every later call refresh first.
        If Not Me.InitialLoad Then
            Me.RefreshDataContext()
        End If
        Me.InitialLoad = False
        Dim lst As New List(Of Project)
        ' The four branches differ only in which of yearID and docType add a condition, while
        ' contID always filters.
        If yearID = 0 Then
            If docType = 0 Then
                For Each itm In (From p In db.tblProjects Join d In db.tblDocuments On p.fldProjectID Equals _
                         d.fldDocumentProjectID Where p.fldProjectContactID = contID _
                         Order By p.fldProjectYear, _
                         p.valTblProjectDescription.fldProjectDescription)
                    ' The join returns one row per matching document, so a project with documents
                    ' in 2019 and 2020 arrives twice when yearID is 0. This check keeps only its
                    ' first row, which keeps the sort order.
                    If itm.p IsNot Nothing AndAlso (From l As Project In lst Where l.ProjectID = itm.p.fldProjectID).Count = 0 Then
                        Dim proj As New Project(itm.p)
                        lst.Add(proj)
                    End If
                Next
            Else
                'Choose all for the docType and contact
                For Each itm In (From p In db.tblProjects Join d In db.tblDocuments On p.fldProjectID Equals _
                         d.fldDocumentProjectID Where p.fldProjectContactID = contID _
                         And d.fldDocumentFileTypeID = docType Order By p.fldProjectYear, _
                         p.valTblProjectDescription.fldProjectDescription)
                    If itm.p IsNot Nothing AndAlso (From l As Project In lst Where l.ProjectID = itm.p.fldProjectID).Count = 0 Then
                        Dim proj As New Project(itm.p)
                        lst.Add(proj)
                    End If
                Next
            End If
        ElseIf docType = 0 Then
            'Choose all for the year
            For Each itm In (From p In db.tblProjects Join d In db.tblDocuments On p.fldProjectID Equals _
                     d.fldDocumentProjectID Where p.fldProjectContactID = contID _
                     And d.fldDocumentYear = yearID Order By p.fldProjectYear, _
                     p.valTblProjectDescription.fldProjectDescription)
                If itm.p IsNot Nothing AndAlso (From l As Project In lst Where l.ProjectID = itm.p.fldProjectID).Count = 0 Then
                    Dim proj As New Project(itm.p)
                    lst.Add(proj)
                End If
            Next
        Else
            For Each itm In (From p In db.tblProjects Join d In db.tblDocuments On p.fldProjectID Equals _
                 d.fldDocumentProjectID Where p.fldProjectContactID = contID _
                 And d.fldDocumentYear = yearID And d.fldDocumentFileTypeID = docType Order By p.fldProjectYear, _
                 p.valTblProjectDescription.fldProjectDescription)
                If itm.p IsNot Nothing AndAlso (From l As Project In lst Where l.ProjectID = itm.p.fldProjectID).Count = 0 Then
                    Dim proj As New Project(itm.p)
                    lst.Add(proj)
                End If
            Next

        End If
        ' When nothing matches, the result is an empty list rather than Nothing.
        Return lst
    End Function

End Class
