Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports RestSharp
Imports Newtonsoft.Json
Imports System.Web.UI.WebControls

Partial Public Class DocumentManager
    Inherits IRefreshableList(Of Document)

    ''' <summary>
    ''' This function loads all of the documents for a company from the database.
    ''' </summary>
    ''' <param name="companyID">The ID of the company whose documents are loaded.</param>
    ''' <param name="documentType">This parameter isn't used in the current version of the database.  It's only used if you want to break your documents into types.</param>
    ''' <returns>A fully populated list of Document Objects.</returns>
    ''' <remarks></remarks>
    Function GetDocuments(companyID As Integer, Optional documentType As String = Nothing) As List(Of Document)
        ' Every call after the first refreshes the data context before it queries.
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        ' A sample install whose stored folder path is still the default is pointed at the actual
        ' install folder before any documents are read. Single quotes are doubled so the path
        ' stays a valid SQL literal.
        If Utility.IsSample AndAlso Utility.nz(Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo", ""), "") = "C:\Program Files\PelriNor\Data\" Then
            Utility.RunSQL(String.Format("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = '{0}'", (Utility.DocInstallPath() & "\Data\").Replace("'", "''")))
        End If
        Return (From x In db.tblDocuments Where x.fldDocumentCompanyID = companyID Order By x.fldDocumentFileName Select New Document(x)).ToList
    End Function

    Function GetDocuments(projectIds As List(Of Integer)) As List(Of Document)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        If Utility.IsSample AndAlso Utility.nz(Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo", ""), "") = "C:\Program Files\PelriNor\Data\" Then
            Utility.RunSQL(String.Format("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = '{0}'", (Utility.DocInstallPath() & "\Data\").Replace("'", "''")))
        End If

        Dim result As IEnumerable(Of Document) = Nothing
        Dim skip = 0
        Dim take = 2000
        ' The loop body runs at least once, so an empty list still sends one query and returns an
        ' empty list.
        Do
            ' Each pass sends at most 2000 values as one IN list, which keeps a single command
            ' under SQL Server's limit of 2100 parameters. For example, 4500 IDs take three
            ' queries: 2000, 2000 and 500.
            Dim docIDs = From x In db.tblDocuments Where projectIds.Skip(skip).Take(take).Contains(x.fldDocumentProjectID)
                         Select New Document(x)
            If result.IsNull Then
                result = docIDs.ToList
            Else
                ' Batches are joined in order without removing duplicates, and the result has no
                ' sort order.
                result = result.Concat(docIDs.ToList)
            End If
            skip += take
        Loop While skip < projectIds.Count
        Return result.ToList
    End Function

    ''' <summary>
    ''' This function returns all documents matching the specified criteria.
    ''' </summary>
    ''' <param name="ids">This is the list of IDs, representing the parent record.</param>
    ''' <param name="idType">This defines the parent record to which documents attach.</param>
    ''' <returns>A fully populated list of Document Objects.</returns>
    ''' <remarks></remarks>
    Function GetDocuments(ids As Integer, Optional idType As IDType = Nothing) As List(Of Document)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        If Utility.IsSample AndAlso Utility.nz(Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo", ""), "") = "C:\Program Files\PelriNor\Data\" Then
            Utility.RunSQL(String.Format("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = '{0}'", (Utility.DocInstallPath() & "\Data\").Replace("'", "''")))
        End If
        Dim query As IQueryable(Of Document)
        ' ContactID is matched against fldDocumentCompanyID. Only the DocumentID case skips
        ' sorting by file name.
        Select Case idType
            Case IDType.ContactID
                query = From x In db.tblDocuments Where x.fldDocumentCompanyID = ids Order By x.fldDocumentFileName Select New Document(x)
            Case IDType.CategoryID
                query = From x In db.tblDocuments Where x.fldDocumentFileTypeID = ids Order By x.fldDocumentFileName Select New Document(x)
            Case IDType.ProjectID
                query = From x In db.tblDocuments Where x.fldDocumentProjectID = ids Order By x.fldDocumentFileName Select New Document(x)
            Case IDType.DocumentID
                query = From x In db.tblDocuments Where x.fldDocumentID = ids Select New Document(x)
        End Select
        Return query.ToList
    End Function

    ''' <summary>
    ''' Loads all of the documents matching the specified filter.
    ''' </summary>
    ''' <param name="filter">The condition that a document record must meet.</param>
    ''' <returns>A fully populated list of Document Objects.</returns>
    ''' <remarks></remarks>
    Function GetDocuments(filter As Func(Of tblDocument, Boolean)) As List(Of Document)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        If Utility.IsSample AndAlso Utility.nz(Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo", ""), "") = "C:\Program Files\PelriNor\Data\" Then
            Utility.RunSQL(String.Format("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = '{0}'", (Utility.DocInstallPath() & "\Data\").Replace("'", "''")))
        End If

        ' Because the filter is a Func and not an Expression, it cannot be turned into SQL. Every
        ' row of tblDocuments is loaded and then filtered in memory.
        Dim query = db.tblDocuments.Where(filter)

        Return query.Select(Function(x) New Document(x)).ToList
    End Function

    Function GetArchivedDocuments(archiveDate As Date) As List(Of Document)
        If Not InitialLoad Then RefreshDataContext()
        InitialLoad = False
        If Utility.IsSample AndAlso Utility.nz(Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo", ""), "") = "C:\Program Files\PelriNor\Data\" Then
            Utility.RunSQL(String.Format("UPDATE tblMyCompanyInfo SET fldDocumentManageFoldersPath = '{0}'", (Utility.DocInstallPath() & "\Data\").Replace("'", "''")))
        End If
        Dim query As IQueryable(Of Document) =
            From x In db.tblDocuments
            Where x.fldDocumentArchiveDate <= archiveDate
            Select New Document(x)

        Return query.ToList
    End Function

End Class
