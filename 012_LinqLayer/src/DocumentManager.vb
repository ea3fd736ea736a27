' Keeps an in-memory list of Document objects read from tblDocuments and writes changes back
' through the shared db context. Each Load overload stores its query in client, then clears the
' list and refills it from that query with loading set to True. Save overloads insert new rows or
' update existing ones, moving the file first when needed, and raise Added or Modified events only
' after the submit succeeds. Delete removes the row and its related history, review and event
' rows. AddFilter overloads only narrow the list already loaded.
Imports LinqLayer.Utility

Partial Public Class DocumentManager
    Inherits IRefreshableList(Of Document)
    ''' <summary>
    ''' True only between Clear and the end of AddRange inside each Load overload; every other path
    ''' leaves it False.
    ''' </summary>
    Private loading As Boolean = False
    ''' <summary>
    ''' Caps the rows returned by the HideHidden and filter loads only; the other loads have no row
    ''' limit.
    ''' </summary>
    Const MAX_DOC_COUNT As Integer = 1000

#Region " Document Manager Constructor Methods "

    ''' <summary>
    ''' Each constructor runs the Load overload with the same parameter types, so a new manager is
    ''' filled as soon as it is built.
    ''' </summary>
    Public Sub New(Optional ByVal HideHidden As Boolean = False)
        Load(HideHidden)
    End Sub

    Public Sub New(ByVal ContactID As Integer)
        Load(ContactID)
    End Sub

    Public Sub New(ByVal DocumentIDs As List(Of Integer))
        Load(DocumentIDs)
    End Sub

    Public Sub New(ByVal id As Integer, ByVal type As IDType)
        Load(id, type)
    End Sub

    Public Sub New(ByVal filter As Func(Of tblDocument, Boolean))
        Load(filter)
    End Sub

    Public Sub New(ByVal DestructionDate As Date)
        Load(DestructionDate)
    End Sub

    Public Sub New(ByVal loadType As DocLoadType)
        Load(loadType)
    End Sub

#End Region

#Region " Load Methods "
    ''' <summary>
    ''' Loads the Document Manager with all documents in tblDocument.
    ''' </summary>
    Public Sub Load(Optional ByVal HideHidden As Boolean = False)
        ' The query is kept in client rather than run inline, so the same selection can be invoked
        ' again. When HideHidden is False, hidden documents are included.
        client = Function() (From d In db.tblDocuments
                             Where Not d.fldIsDeleted AndAlso
                             (Not d.fldHidden OrElse Not HideHidden)
                             Take MAX_DOC_COUNT
                             Select New Document(d)).ToList()
        ' The flag wraps Clear and AddRange so the whole refill happens with loading True; if the
        ' query throws, it stays True.
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub

    ''' <summary>
    ''' Loads the Document Manager with all documents for an associated Contact.
    ''' </summary>
    ''' <param name="ContactID">The ContactID of the Contact we want Documents for.</param>
    Public Sub Load(ByVal ContactID As Integer)

        ' Rows are matched on fldDocumentCompanyID, so a contact's documents are the ones whose
        ' company ID equals the given ContactID; deleted rows are skipped.
        client = Function() (From d In db.tblDocuments
                             Where d.fldDocumentCompanyID = ContactID AndAlso Not d.fldIsDeleted
                             Select New Document(d)).ToList
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub

    ''' <summary>
    ''' Loads the document manager with a list of documents specified by the passed DocumentIDs
    ''' </summary>
    ''' <param name="DocumentIDs">The IDs of the Documents to load.</param>
    Public Sub Load(ByVal DocumentIDs As List(Of Integer))
        ' Contains on the captured list is part of the query; IDs with no row, or only a deleted
        ' row, add nothing, and an empty list gives an empty result.
        client = Function() (From d In db.tblDocuments
                             Where DocumentIDs.Contains(d.fldDocumentID) AndAlso Not d.fldIsDeleted
                             Select New Document(d)).ToList
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub

    ''' <summary>
    ''' Loads the document manager with a list of documents for a given associated record.
    ''' </summary>
    ''' <param name="id">The integer Id of the associated item you wish to load documents for.</param>
    ''' <param name="type">An enum indicating the type of record passed by id.</param>
    Public Sub Load(ByVal id As Integer, ByVal type As IDType)
        ' The Select Case runs each time client is invoked, so type and id stay captured in the
        ' closure and a later reload repeats the same branch.
        client = Function()
                     Select Case type
                         Case IDType.ContactID
                             Return (From d In db.tblDocuments
                                     Where d.fldDocumentCompanyID = id AndAlso Not d.fldIsDeleted
                                     Select New Document(d)).ToList
                         Case IDType.DocumentID
                             Return (From d In db.tblDocuments
                                     Where d.fldDocumentID = id AndAlso Not d.fldIsDeleted
                                     Select New Document(d)).ToList()

                         Case IDType.ProjectID
                             Return (From d In db.tblDocuments
                                     Where d.fldDocumentProjectID = id AndAlso Not d.fldIsDeleted
                                     Select New Document(d)).ToList()

                         Case IDType.CategoryID
                             Return (From d In db.tblDocuments
                                     Where d.fldDocumentFileTypeID = id AndAlso Not d.fldIsDeleted
                                     Select New Document(d)).ToList()

                         ' Events are reached through the relationship rows, so a document matches
                         ' when any of its links has this event ID.
                         Case IDType.EventID
                             Return (From d In db.tblDocuments
                                     Where d.tblDocumentEventRelationships.Any(Function(r) r.fldEventID = id) AndAlso Not d.fldIsDeleted
                                     Select New Document(d)).ToList()

                         ' An unrecognised IDType selects only rows whose ID is 0 and does not
                         ' test the deleted flag.
                         Case Else
                             Return (From d In db.tblDocuments
                                     Where d.fldDocumentID = 0
                                     Select New Document(d)).ToList()

                     End Select
                 End Function
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub
    ''' <summary>
    ''' Loads the Document Manager with documents satisfying the given Linq query.
    ''' </summary>
    ''' <param name="filter">The Linq query to search the tblDocument table with.</param>
    Public Sub Load(ByVal filter As Func(Of tblDocument, Boolean))
        ' The filter is a Func and not an Expression, so it cannot be turned into SQL: the rows
        ' are read and filtered in memory.
        client = Function() (From d In db.tblDocuments.AsEnumerable()
                             Where Not d.fldIsDeleted AndAlso
                             filter.Invoke(d)
                             Take MAX_DOC_COUNT
                             Select New Document(d)).ToList()
        ' With AsEnumerable, Take applies after the in-memory filter, so up to MAX_DOC_COUNT
        ' matching rows are kept.
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub


    ''' <summary>
    ''' Loads the Document Manager with all documents with a DestructionDate on or after the given date.
    ''' </summary>
    ''' <param name="DestructionDate">The destruction date to check against.</param>
    Public Sub Load(ByVal DestructionDate As Date)
        client = Function() (From d In db.tblDocuments
                             Where d.fldDestructionDate >= DestructionDate AndAlso
                             Not d.fldIsDeleted
                             Select New Document(d)).ToList()
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub

    Public Sub Load(ByVal loadType As DocLoadType)
        ' The loadType is captured here, so a later reload picks the same portal.
        client = Function() GetEmailAttachments(loadType)
        loading = True
        Clear()
        AddRange(client.Invoke())
        loading = False
    End Sub

    ''' <summary>
    ''' The documents already sent to a portal: the firm portal (Portal2ID) or the old portal (PortalID).
    ''' </summary>
    Private Function GetEmailAttachments(ByVal loadType As DocLoadType) As List(Of Document)
        ' LoadDocSyncedToFirmPortal checks Portal2ID, and any other DocLoadType falls through to
        ' PortalID. GetValueOrDefault turns a null ID into 0, so rows never sent to that portal
        ' are left out.
        If loadType = DocLoadType.LoadDocSyncedToFirmPortal Then
            Return (From d In db.tblDocuments
                    Where d.Portal2ID.GetValueOrDefault <> 0 AndAlso Not d.fldIsDeleted
                    Select New Document(d)).ToList()
        End If
        Return (From d In db.tblDocuments
                Where d.PortalID.GetValueOrDefault <> 0 AndAlso Not d.fldIsDeleted
                Select New Document(d)).ToList()
    End Function


#End Region

    ''' <summary>
    ''' Adds a New Document to the data layer.
    ''' </summary>
    ''' <returns>The newly created Document.</returns>
    Public Overrides Function AddNew() As Document
        ' The document joins the list but not the database; nothing is written until a Save
        ' overload sees its DocumentID of 0.
        Dim d As New Document
        Add(d)
        Return d
    End Function

    Public Overloads Function AddNew(ByVal File As IO.FileInfo) As Document
        ' A missing file throws before any document is created, so the list is unchanged.
        If File.Exists = False Then
            Throw New IO.FileNotFoundException
        End If
        Dim d As New Document
        ' Name, Extension and FullName are taken from FileInfo, so FileExtension keeps its leading
        ' dot, as in ".pdf".
        d.FileName = File.Name
        d.FileExtension = File.Extension
        d.DocumentPath = File.FullName
        Add(d)
        Return d
    End Function

#Region " Save Methods "

    Public Overrides Sub Save()
        ' Each document goes through Save(doc), which catches its own errors, so one failing
        ' document does not stop the others.
        For Each doc In Me
            Save(doc)
        Next
    End Sub

    Public Overloads Sub Save(ByVal moveFile As Boolean)
        For Each doc In Me
            Save(doc, moveFile)
        Next
    End Sub

    Public Overloads Sub Save(ByVal OldName As String, ByVal NewName As String)
        For Each doc In Me
            ' Every document before the last only has its details saved; the folder move is done
            ' once, after the last document is saved. An empty list does nothing.
            If Not doc.Equals(Me.Last) Then
                SaveDocumentDetails(doc, OldName, NewName)
            Else
                ' The old location is read before the last document is saved and the new one after
                ' it, so the two paths show the folder before and after the rename.
                Dim OldLocation As String = Utility.GetContactPath(doc, OldName, True)
                SaveDocumentDetails(doc, OldName, NewName)

                Dim NewLocation As String = Utility.GetContactPath(doc, NewName, False)
                'Move folder contents if folder moved.
                If OldLocation <> NewLocation Then
                    Try
                        ' If the target folder already exists, its contents are merged in by
                        ' MoveFilesRecursively; otherwise the whole folder is moved. A failure is
                        ' only logged, and the saved rows stay as they are.
                        If IO.Directory.Exists(NewLocation) Then
                            Dim oldDI As New IO.DirectoryInfo(OldLocation)
                            Dim newDI As New IO.DirectoryInfo(NewLocation)
                            MoveFilesRecursively(oldDI, newDI)
                        Else
                            IO.Directory.Move(OldLocation, NewLocation)
                        End If
                    Catch ex As Exception
                        HandleExceptionXML(ex)
                    End Try
                End If
            End If
        Next

    End Sub

    Public Overrides Sub Save(ByVal doc As Document)
        Try
            If doc.NeedsMoved Then
                ' DocumentPath is stored as name#path#, for example "a.pdf#<folder>\a.pdf#". Here
                ' the raw FileName is used; the docDate and moveFile overloads pass it through
                ' MakeStringPathFriendly first.
                doc.DocumentPath = doc.FileName & "#" & MoveDocToDocManagement(doc) & "#"
            End If

            Dim Add As Boolean = False
            ' A DocumentID of 0 marks a document with no row yet, so it is queued for insert and
            ' reported as Added instead of Modified.
            If doc.DocumentID = 0 Then
                db.tblDocuments.InsertOnSubmit(doc.DocumentTable)
                Add = True
            End If

            ' Each date is read and written back through its own property, so the setter runs on
            ' the current value before the submit.
            doc.AccessedDate = doc.AccessedDate
            doc.ActionDate = doc.ActionDate
            doc.ArchiveDate = doc.ArchiveDate
            doc.DocumentDate = doc.DocumentDate
            doc.UpdateModifiedDate()
            doc.UploadDate = doc.UploadDate

            ' The event is raised only after this call returns. If it throws, neither Added nor
            ' Modified is raised; the error is shown unless DisableUI is set, and then logged.
            SubmitChanges(db)

            If Add Then
                RaiseAdded(doc)
            Else
                RaiseModified(doc)
            End If
        Catch ex As Exception
            If Not DisableUI Then MsgBox(ex.Message, MsgBoxStyle.Critical, "Error Saving Document")
            HandleExceptionXML(ex)
        End Try
    End Sub

    Public Overloads Sub Save(ByVal doc As Document, ByVal docDate As Date)
        Try
            If doc.NeedsMoved Then
                doc.DocumentPath = MakeStringPathFriendly(doc.FileName) & "#" & MoveDocToDocManagement(doc) & "#"
            End If

            Dim Add As Boolean = False
            If doc.DocumentID = 0 Then
                db.tblDocuments.InsertOnSubmit(doc.DocumentTable)
                Add = True
            End If

            doc.AccessedDate = doc.AccessedDate
            doc.ActionDate = doc.ActionDate
            doc.ArchiveDate = doc.ArchiveDate
            ' Unlike the other Save overloads, this one replaces DocumentDate with docDate; the
            ' other dates are written back unchanged.
            doc.DocumentDate = docDate
            doc.UpdateModifiedDate()
            doc.UploadDate = doc.UploadDate

            SubmitChanges(db)

            If Add Then
                RaiseAdded(doc)
            Else
                RaiseModified(doc)
            End If
        Catch ex As Exception
            If Not DisableUI Then MsgBox(ex.Message, MsgBoxStyle.Critical, "Error Saving Document")
            HandleExceptionXML(ex)
        End Try
    End Sub

    Public Overloads Sub Save(ByVal doc As Document, ByVal MoveFile As Boolean)
        Try
            If doc.NeedsMoved Then
                ' The moveFile flag only reaches MoveDocToDocManagement and changes nothing else
                ' in the save.
                doc.DocumentPath = MakeStringPathFriendly(doc.FileName) & "#" & MoveDocToDocManagement(doc, MoveFile) & "#"
            End If

            Dim Add As Boolean = False
            If doc.DocumentID = 0 Then
                db.tblDocuments.InsertOnSubmit(doc.DocumentTable)
                Add = True
            End If

            doc.AccessedDate = doc.AccessedDate
            doc.ActionDate = doc.ActionDate
            doc.ArchiveDate = doc.ArchiveDate
            doc.DocumentDate = doc.DocumentDate
            doc.UpdateModifiedDate()
            doc.UploadDate = doc.UploadDate

            SubmitChanges(db)

            If Add Then
                RaiseAdded(doc)
            Else
                RaiseModified(doc)
            End If
        Catch ex As Exception
            If Not DisableUI Then MsgBox(ex.Message, MsgBoxStyle.Critical, "Error Saving Document")
            HandleExceptionXML(ex)
        End Try
    End Sub

    Public Sub SaveDocumentDetails(ByVal document As Document, ByVal OldName As String, ByVal NewName As String)
        Try
            If document.NeedsMoved Then
                ' The new path comes from GetNewDocumentPath with the old and new names, not from
                ' MoveDocToDocManagement, and is wrapped in the same name#path# format.
                document.DocumentPath = MakeStringPathFriendly(document.FileName) & "#" & GetNewDocumentPath(document, OldName, NewName) & "#"
            End If

            Dim Add As Boolean = False
            If document.DocumentID = 0 Then
                db.tblDocuments.InsertOnSubmit(document.DocumentTable)
                Add = True
            End If

            document.AccessedDate = document.AccessedDate
            document.ActionDate = document.ActionDate
            document.ArchiveDate = document.ArchiveDate
            document.DocumentDate = document.DocumentDate
            document.UpdateModifiedDate()
            document.UploadDate = document.UploadDate

            SubmitChanges(db)

            If Add Then
                RaiseAdded(document)
            Else
                RaiseModified(document)
            End If
        Catch ex As Exception
            If Not DisableUI Then MsgBox(ex.Message, MsgBoxStyle.Critical, "Error Saving Document")
            HandleExceptionXML(ex)
        End Try
    End Sub

    Public Overrides Function [Get](id As Integer) As Document
        ' The loaded list is checked first; on a miss the database is queried by ID without the
        ' deleted filter, and Nothing is returned when no row exists.
        Dim docFromTable = MyBase.Get(id)
        If docFromTable IsNot Nothing Then Return docFromTable
        Return (From doc In db.tblDocuments Where doc.fldDocumentID = id Select New Document(doc)).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs the same steps as Save(doc) but rethrows any error to the caller, with no message box
    ''' or log.
    ''' </summary>
    Public Sub SaveUnsafe(ByVal doc As Document)
        Try
            If doc.NeedsMoved Then
                doc.DocumentPath = doc.FileName & "#" & MoveDocToDocManagement(doc) & "#"
            End If

            Dim Add As Boolean = False
            If doc.DocumentID = 0 Then
                db.tblDocuments.InsertOnSubmit(doc.DocumentTable)
                Add = True
            End If

            doc.AccessedDate = doc.AccessedDate
            doc.ActionDate = doc.ActionDate
            doc.ArchiveDate = doc.ArchiveDate
            doc.DocumentDate = doc.DocumentDate
            doc.UpdateModifiedDate()
            doc.UploadDate = doc.UploadDate

            SubmitChanges(db)

            If Add Then
                RaiseAdded(doc)
            Else
                RaiseModified(doc)
            End If

        Catch
            Throw
        End Try
    End Sub

    <Obsolete("Use Utility.MoveDocToDocManagement instead.", True)>
    Private Function MoveDocument(ByRef d As Document) As String

#Region "MoveToDefaultFolder"
        ' A missing file gives an empty path and creates no folders.
        If d.IsMissing Then
            Return ""
        End If
        '----------------------------------------------------GET DIRECTORY NAME
        Dim dirName As String = GetMainDocManagementFolder()
        ' A trailing backslash is added so each folder part below can simply be appended.
        If dirName.Substring(dirName.Length - 1) <> "\" Then
            dirName &= "\"
        End If

        'WORKING WITH MASTER CONTACT ACCOUNT NUMBER INSTEAD OF CONTACT, SO USE THE FOLLOWING CODE
        If nz(DLookup("UseAcctNumberInDocMgmt", "tblMyCompanyInfo2", "fldCompanyID = " & GetContactCompanyID(d.ContactID)), False) Then
            Dim acctNumber As String = GetCompanyAccountNumber(d.ContactID)
            If acctNumber.Trim > "" Then
                dirName &= MakeStringPathFriendly(GetCompanyAccountNumber(d.ContactID)) & "\"
            Else
                dirName &= MakeStringPathFriendly(GetCompanyName(d.ContactID)) & "\"
            End If
        Else
            dirName &= MakeStringPathFriendly(GetCompanyName(d.ContactID)) & "\"
        End If

        ' Year, project and category folders are added only when not empty. For example, main
        ' folder D, company C and year Y with no project or category give "D\C\Y\".
        If d.YearString <> "" Then
            dirName &= MakeStringPathFriendly(d.YearString) & "\"
        End If
        If d.ProjectString <> "" Then
            dirName &= MakeStringPathFriendly(d.ProjectString) & "\"
        End If
        If d.CategoryString <> "" Then
            dirName &= MakeStringPathFriendly(d.CategoryString) & "\"
        End If

        Try
            CreateDirectory(dirName)
        Catch ex As Exception
            Throw New DocumentMoveFailedException(ex.Message)
        End Try
        '-----------------------------------------------------GET FILE NAME
        Dim fi As New IO.FileInfo(dirName & d.FileName)
        ' On a name clash, counters are tried in turn: "scan.pdf" becomes "scan(0).pdf", then
        ' "scan(1).pdf", until a name is free. The base is the text before the last dot, followed
        ' by FileExtension as it is.
        If fi.Exists Then
            Dim c As Integer = 0
            Dim fn As String = d.FileName.Substring(0, d.FileName.LastIndexOf("."))
            fn &= "(" & c & ")" & d.FileExtension
            While New IO.FileInfo(dirName & fn).Exists
                c += 1
                fn = d.FileName.Substring(0, d.FileName.LastIndexOf("."))
                fn &= "(" & c & ")" & d.FileExtension
            End While
            d.FileName = fn
        End If
        'DONE GETTING FILENAME
        d.ScanPath = dirName.Substring(0, dirName.Length - 1)
        dirName &= d.FileName
        '-------------------------------------------------------COPY FILE & SAVE DOC
        Dim ret As String = ""

        Try
            Dim path As String = d.DocumentPath
            ' A stored name#path#something value is split on "#", and the middle part is used as
            ' the source path.
            If path.Contains("#") Then
                path = path.Split("#"c)(1)
            End If
            ' The move is skipped when the file is already at the target, but the target path is
            ' still returned.
            If path <> dirName Then
                My.Computer.FileSystem.MoveFile(path, dirName)
            End If
            ret = dirName
        Catch ex As Exception
            Throw New DocumentMoveFailedException(ex.Message)
        End Try
#End Region

        'Then Return the DocumentPath
        Return ret
    End Function
#End Region

    Public Overrides Sub Delete(ByVal doc As Document)

        ' The activity list event is removed even for a document with no row, and Remove at the
        ' end always runs as well.
        DeleteActivityListEvent(doc)

        If doc.DocumentID <> 0 Then
            Dim id As Integer = doc.DocumentID
            doc.AccessedDate = doc.AccessedDate
            doc.ActionDate = doc.ActionDate
            doc.ArchiveDate = doc.ArchiveDate
            doc.DocumentDate = doc.DocumentDate
            doc.ModifiedDate = doc.ModifiedDate
            doc.UploadDate = doc.UploadDate
            ' Deleted is raised before the row is queued and submitted, so handlers still see the
            ' document as it was.
            RaiseDeleted(doc)
            db.tblDocuments.DeleteOnSubmit(doc.DocumentTable)
            SubmitChanges(db)

            RunSQL("DELETE FROM tblDocumentHistory WHERE fldDocumentID = " & id)

            RunSQL("DELETE FROM DocumentReviewRelationships WHERE DocumentID = " & id)

            ' Removes every review that no DocumentReviewRelationships row refers to any more,
            ' across all documents, after this document's links were deleted above.
            RunSQL("DELETE tblDocumentReviews FROM tblDocumentReviews LEFT JOIN DocumentReviewRelationships ON fldDocumentReviewID = ReviewID WHERE ID IS NULL")

            RunSQL("DELETE FROM tblDocumentEventRelationship WHERE fldDocumentID = " & id)
        End If

        Remove(doc)
    End Sub

#Region " Add Filter "
    ''' <summary>
    ''' Filters remove items from the list already loaded and never query the database, so they
    ''' stack; only a new Load brings removed documents back.
    ''' </summary>
    Public Sub AddFilter(ByVal Proj As Project)
        ' Documents with no project are removed as well, so only those whose ProjectID equals the
        ' project's ID are kept.
        RemoveAll(Function(d) nz(d.ProjectID, 0) = 0 OrElse d.ProjectID <> Proj.ProjectID)
    End Sub

    Public Sub AddFilter(ByVal Category As DocCategory)
        RemoveAll(Function(d) nz(d.FileTypeID, 0) = 0 OrElse d.FileTypeID <> Category.FileTypeID)
    End Sub

    Public Sub AddFilter(ByVal Year As Integer)
        RemoveAll(Function(d) d.Year <> Year)
    End Sub

    Public Sub AddFilter(ByVal Staff As Employee)
        ' An EmployeeID of 0 is removed even if the staff member's own ID is 0.
        RemoveAll(Function(d) d.EmployeeID = 0 OrElse d.EmployeeID <> Staff.EmployeeID)
    End Sub

    Public Sub AddFilter(ByVal Search As String, ByVal Extension As Boolean)
        ' With Extension True the search text must equal FileExtension exactly, including any dot.
        ' Otherwise it is compared with ApproximateDocumentDate as text.
        If Extension Then
            RemoveAll(Function(d) d.FileExtension <> Search)
        Else
            RemoveAll(Function(d) d.ApproximateDocumentDate <> Search)
        End If
    End Sub
#End Region

End Class
