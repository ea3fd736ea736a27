Imports System.IO
Imports Xunit

''' <summary>
''' A document added for a file already on disk, and documents loaded through a filter.
''' </summary>
Public Class DocumentManagerTests

    <Fact>
    Public Sub ADocumentAddedForAFileIsThatFile()
        StandIn.Use()
        Dim file As New FileInfo(Path.Combine(Path.GetTempPath(), "Return " & StandIn.NewID() & ".pdf"))
        Try
            IO.File.WriteAllText(file.FullName, "signed return")
            Dim doc As Document = New DocumentManager(New List(Of Integer)).AddNew(file)
            Assert.Equal({file.Name, ".pdf", file.FullName}, {doc.FileName, doc.FileExtension, doc.PhysicalLocation})
        Finally
            file.Delete()
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AFilterLoadsTheDocumentsItMatches()
        StandIn.Use()
        Try
            Dim name As String = "Filtered " & StandIn.NewID() & ".pdf"
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblDocuments.InsertOnSubmit(New tblDocument With {.fldDocumentFileName = name})
                db.SubmitChanges()
            End Using
            Using docs As New DocumentManager(Function(d) d.fldDocumentFileName = name)
                Assert.Equal(name, Assert.Single(docs).FileName)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnknownCategoryIsOnlyLookedUpByDefault()
        StandIn.Use()
        Try
            Dim name As String = "Category " & StandIn.NewID()
            Assert.Equal(0, Utility.GetCategoryFromString(name))
            Assert.Equal(0, Utility.DCount("*", "valtblFileType", "fldFileTypeDescription = @p0", New SqlClient.SqlParameter("@p0", name)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
