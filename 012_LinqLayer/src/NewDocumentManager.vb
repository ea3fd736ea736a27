' Saves a batch of documents into document management and reads them back by path, using one LINQ
' to SQL context owned by the manager. SaveToDocManagement moves each file with
' Utility.MoveDocToDocManagement and stores the returned location in the "name#path#" form that
' GetDocumentsFromPath later matches. It then inserts the row and logs a DOCUMENT_ADDED history
' entry. Dispose disposes every held document and then the context.
Imports System.Data.Linq

Public Class NewDocumentManager
    Inherits List(Of Document)
    Implements IDisposable

    ''' <summary>
    ''' Shared by every insert and query made through this instance and disposed along with it.
    ''' </summary>
    Private db As PelriNorDataContext = New PelriNorDataContext(Utility.GetSQLConnectionString(ConnCmdTimeout.DEFAULT))


    ''' <summary>
    ''' Values are written as their numbers into tblDocumentHistory.fldType, so DOCUMENT_ADDED is
    ''' stored as 11; renumbering changes the meaning of rows already stored.
    ''' </summary>
    Public Enum DocumentHistoryType
        DOCUMENT_CREATED = 1
        DOCUMENT_MODIFIED = 2
        DOCUMENT_ACCESSED = 3
        DOCUMENT_EMAILED = 4
        DOCUMENT_PRINTED = 5
        DOCUMENT_DELETED = 6
        PROFILE_VIEWED = 7
        PROFILE_CHANGED = 8
        DOCUMENT_REMOVED = 9
        DOCUMENT_COPIED = 10
        DOCUMENT_ADDED = 11
        FILE_NAME_CHANGED = 12
        DOCUMENT_ARCHIVED = 13
        DOCUMENT_UPLOADED = 14
        DOCUMENT_DOWNLOADED = 15
    End Enum

    ''' <summary>
    ''' The new document is only held in the list; nothing reaches the database until
    ''' SaveToDocManagement runs.
    ''' </summary>
    Public Function AddNew() As Document

        AddNew = New Document

        Me.Add(AddNew)

    End Function

    ''' <summary>
    ''' Saves in list order; an exception from one document ends the loop, so the documents after it
    ''' are not saved.
    ''' </summary>
    Public Sub SaveToDocManagement(forReindex As Boolean)

        For Each d As Document In Me
            SaveToDocManagement(d, forReindex)
        Next

    End Sub


    Public Sub SaveToDocManagement()

        For Each d As Document In Me
            SaveToDocManagement(d)
        Next

    End Sub

    ''' <summary>
    ''' Moves the file first; an empty path from the move counts as failure and becomes a
    ''' DocumentMoveFailedException.
    ''' </summary>
    Public Sub SaveToDocManagement(d As Document, Optional ForReindex As Boolean = False)


        Try


            Dim newPath As String = ""

            newPath = Utility.MoveDocToDocManagement(d, ForReindex)

            If newPath <> "" Then

                ' For example, FileName "report.pdf" with newPath "D:\Docs\report.pdf" stores
                ' "report.pdf#D:\Docs\report.pdf#", the same form GetDocumentsFromPath builds.
                d.DocumentPath = d.FileName & "#" & newPath & "#"

                ' A missing document still gets its path updated but gets no row and no history
                ' entry.
                If Not d.IsMissing Then

                    db.tblDocuments.InsertOnSubmit(d.DocumentTable)

                    Try

                        Utility.SubmitChanges(db)

                        If Utility.nz(d.ProjectID, 0) > 0 Then

                            d.ProjectID = d.ProjectID

                            Utility.SubmitChanges(db)

                        End If

                        ' Logged only after the row was submitted.
                        Me.AddDocumentHistoryEntry(d.DocumentID, DocumentHistoryType.DOCUMENT_ADDED)

                    Catch ex As Exception

                        ' Cancels the still-queued insert so a later SubmitChanges on this shared
                        ' context does not send it again, then reports and rethrows.
                        If db.GetChangeSet().Inserts.Contains(d.DocumentTable) Then db.tblDocuments.DeleteOnSubmit(d.DocumentTable)
                        If Not Utility.DisableUI Then MsgBox(ex.Message)
                        Utility.HandleExceptionXML(ex)
                        Throw

                    End Try


                End If
            Else
                Throw New DocumentMoveFailedException("Unable to move file")
            End If


        Catch ex As Exception

            ' Pending changes are submitted and DOCUMENT_ADDED logged only while this document's insert
            ' is still pending; the failure is then passed on to the caller.
            If db.GetChangeSet().Inserts.Contains(d.DocumentTable) Then
            Try

                Utility.SubmitChanges(db)

                If Utility.nz(d.ProjectID, 0) > 0 Then

                    d.ProjectID = d.ProjectID

                    Utility.SubmitChanges(db)

                End If

                Me.AddDocumentHistoryEntry(d.DocumentID, DocumentHistoryType.DOCUMENT_ADDED)

            Catch ex2 As Exception

                ' Errors from this retry are reported but not rethrown, so the caller receives the
                ' original exception.
                If Not Utility.DisableUI Then MsgBox(ex2.Message)
                Utility.HandleExceptionXML(ex2)

            End Try
            End If

            Throw

        End Try

    End Sub

    Public Sub AddDocumentHistoryEntry(DocumentID As Integer, EntryType As DocumentHistoryType)

        ' fldType receives the enum's number, and fldEmployeeID receives the current employee from
        ' Utility.GetEmployeeID, stamped with the local time.
        Utility.RunSQL("INSERT INTO tblDocumentHistory (fldDocumentID, fldEmployeeID, fldDateTime, fldType) VALUES (" & DocumentID & ", " & Utility.GetEmployeeID() & ", '" & Utility.ToSQLLongDateFormat(Date.Now) & "', " & EntryType & ")")

    End Sub

    Public Shared Function GetDocumentsFromPath(path As String) As NewDocumentManager

        GetDocumentsFromPath = New NewDocumentManager

        ' Matches rows stored either as the bare path or in the "name#path#" form written by
        ' SaveToDocManagement.
        Dim DocString As String = System.IO.Path.GetFileName(path) & "#" & path & "#"

        For Each doc In GetDocumentsFromPath.db.tblDocuments.Where(Function(x) x.fldDocumentPath = path Or x.fldDocumentPath = DocString)

            GetDocumentsFromPath.Add(New Document(doc))

        Next

    End Function


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                ' Documents are disposed before the list is cleared and the context is closed.
                For Each r As Document In Me

                    r.Dispose()

                Next

                Me.Clear()

                Me.db.Dispose()

            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
