' Wraps one tblDocument row as a Document object. Its properties read and write the row's columns
' and clamp every date to 1/1/1970 or later. Changing the contact, project, file type or year sets
' NeedsMoved and recomputes ScanPath through UpdatePath. The stored path may take the form
' "name#physical path#"; PhysicalLocation, PhysicalFile and IsMissing turn it into a FileInfo,
' which the size, date, open and refresh members depend on. OpenDocument, UpdateModifiedDate and
' ForceUpdateModifiedDate copy the file's last write time into the row and persist it through
' TrySave, which holds a lock shared by all instances; OpenDocument and ForceUpdateModifiedDate
' then raise the shared DocumentDateChanged event.
Imports System.Globalization
Imports System.IO

Partial Public Class Document
    Inherits ManagedDTO
    Implements IComparable(Of Document)

    ''' <summary>
    ''' Shared event, so a listener receives it for every Document instance; the sender is the
    ''' document whose modified date was just saved.
    ''' </summary>
    Public Shared Event DocumentDateChanged As EventHandler

    ''' <summary>
    ''' Every column property goes through DocumentTable, so once Dispose sets it to Nothing those
    ''' properties throw NullReferenceException.
    ''' </summary>
    Dim _DocTable As tblDocument
    ''' <summary>
    ''' The contact, project, file type, year, file name, extension and scan path setters set this
    ''' to True, and no code in this class sets it back to False.
    ''' </summary>
    Dim _NeedsMoved As Boolean = False
    Dim _IsAdded As Boolean = False
    ''' <summary>
    ''' Passed as the last argument to GetDocumentFolderPath by the DocumentPath getter and by
    ''' UpdatePath's ScanPath step; FutureDocumentPath and UpdatePath's rewrite of DocumentPath pass
    ''' False instead.
    ''' </summary>
    Dim _IsProFile As Boolean = False
    ''' <summary>
    ''' A new document gets an empty row with all three dates set to now, and each date goes through
    ''' its clamping setter.
    ''' </summary>
    Public Sub New()
        MyBase.new
        _DocTable = New tblDocument
        DocumentDate = Date.Now
        ModifiedDate = Date.Now
        AccessedDate = Date.Now
    End Sub

    ''' <summary>
    ''' Wraps an existing row and leaves its stored values as they are, with no date stamping.
    ''' </summary>
    Public Sub New(ByVal doc As tblDocument)
        _DocTable = doc
    End Sub

    Public Property IsAdded As Boolean
        Get
            Return _IsAdded
        End Get
        Set(value As Boolean)
            _IsAdded = value
        End Set
    End Property

    Public Property IsProFile As Boolean
        Get
            Return _IsProFile
        End Get
        Set(value As Boolean)
            _IsProFile = value
        End Set
    End Property

    Public Property NeedsMoved As Boolean
        Get
            Return _NeedsMoved
        End Get
        Set(value As Boolean)
            _NeedsMoved = value
        End Set
    End Property

    ''' <summary>
    ''' The setter assigns an Object to a tblDocument property, so a value of any other type fails
    ''' the conversion at run time.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return DocumentTable
        End Get
        Set(value As Object)
            DocumentTable = value
        End Set
    End Property

    Public Property DocumentTable As tblDocument
        Get
            Return _DocTable
        End Get
        Set(ByVal value As tblDocument)
            _DocTable = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return DocumentID
        End Get
    End Property

    ''' <summary>
    ''' True when PhysicalFile is Nothing (empty or rejected path), when the file does not exist, or
    ''' when evaluation throws, for example after Dispose has cleared DocumentTable.
    ''' </summary>
    Public ReadOnly Property IsMissing() As Boolean
        Get
            Dim isMiss As Boolean = False
            Try
                isMiss = PhysicalFile Is Nothing OrElse Not PhysicalFile.Exists
            Catch ex As Exception
                isMiss = True
            End Try
            Return isMiss
        End Get
    End Property
    ''' <summary>
    ''' Assignments are ignored; the ID comes only from the row's fldDocumentID.
    ''' </summary>
    Public Property DocumentID() As Integer
        Get
            Return nz(DocumentTable.fldDocumentID, 0)
        End Get

        Set(ByVal Value As Integer)
        End Set
    End Property
    Public Property ContactID() As Integer
        Get
            Return nz(DocumentTable.fldDocumentCompanyID, 0)
        End Get

        Set(ByVal Value As Integer)
            ' Runs only on a real change. UpdatePath returns at once for an unsaved document or a
            ' missing file, so in those cases only NeedsMoved records the change.
            If Value <> ContactID Then
                DocumentTable.fldDocumentCompanyID = Value
                NeedsMoved = True
                UpdatePath()
            End If
        End Set
    End Property
    Public Property DocumentDate() As Date
        Get
            Return nz(DocumentTable.fldDocumentDate, NullDate)
        End Get

        Set(ByVal Value As Date)
            ' Any value on or before 1/1/1970 is stored as 1/1/1970, so 12/31/1969 and
            ' Date.MinValue both become 1/1/1970; the other date setters use the same rule.
            If Value > #1/1/1970# Then
                DocumentTable.fldDocumentDate = Value
            Else
                DocumentTable.fldDocumentDate = #1/1/1970#
            End If
        End Set
    End Property
    Public Property EmployeeID() As Integer
        Get
            Return nz(DocumentTable.fldDocumentStaffID, 0)
        End Get

        Set(ByVal Value As Integer)
            DocumentTable.fldDocumentStaffID = Value
        End Set
    End Property
    Public Property DeliveryID() As Integer?
        Get
            Return nz(DocumentTable.fldDocumentDeliveryID, 0)
        End Get

        Set(ByVal Value As Integer?)
            DocumentTable.fldDocumentDeliveryID = Value
        End Set
    End Property
    Public Property DocumentPrivate() As Boolean
        Get
            Return nz(DocumentTable.fldDocumentPrivate, False)
        End Get

        Set(ByVal Value As Boolean)
            DocumentTable.fldDocumentPrivate = Value
            ' Clearing the private flag also empties PrivateList; setting it to True leaves the
            ' list as it is.
            If Value = False Then PrivateList = ""
        End Set
    End Property
    Public Property PrivateList() As String
        Get
            Return nz(DocumentTable.fldDocumentPrivateList, "")
        End Get
        Set(ByVal Value As String)
            DocumentTable.fldDocumentPrivateList = Value
        End Set
    End Property
    Public Property DocumentPath() As String
        Get
            Dim retStr As String
            ' The default location is built on every read, even when the stored path already
            ' resolves.
            Dim defaultLoc As String = Path.Combine(GetDocumentFolderPath(ContactID, ProjectID, , FileTypeID, Year, IsProFile), FileName)
            Dim val = nz(DocumentTable.fldDocumentPath, "")
            Dim procVal = val
            ' In the "name#path#" form the physical path is the segment after the first "#":
            ' "a.pdf#C:\Docs\a.pdf#" gives "C:\Docs\a.pdf".
            If (procVal.Contains("#")) Then
                procVal = Split(val, "#")(1)
            End If
            ' If the stored path resolves, it is returned unchanged. Otherwise a file found at the
            ' default location makes this getter rewrite the row. If neither exists, the stale
            ' stored text is returned.
            If (File.Exists(procVal)) Then
                retStr = val
            ElseIf (File.Exists(defaultLoc)) Then
                ' The row is rewritten only for a saved document. UpdatePath(True) then formats
                ' the path again with the folder built with False as the last argument, and its
                ' DocumentPath setter refreshes the dates from the file.
                If DocumentID <> 0 Then DocumentTable.fldDocumentPath = $"{FileName}#{defaultLoc}#"
                UpdatePath(True)
                retStr = nz(DocumentTable.fldDocumentPath, "")
            Else
                retStr = nz(DocumentTable.fldDocumentPath, "")
            End If
            Return retStr
        End Get

        Set(ByVal Value As String)
            ' HasChanged is raised only when the text differs, but the value is stored and the
            ' dates are refreshed on every assignment.
            If Value <> DocumentTable.fldDocumentPath Then
                HasChanged = True
            End If
            DocumentTable.fldDocumentPath = Value
            Try
                ' Copies the file system's access, creation and write times into the row; times
                ' before NullDate become now. Any exception is swallowed, so the path stays stored
                ' and the dates keep their earlier values.
                If Not IsMissing Then
                    AccessedDate = PhysicalFile.LastAccessTime
                    DocumentDate = PhysicalFile.CreationTime
                    ModifiedDate = PhysicalFile.LastWriteTime
                    If AccessedDate < NullDate Then AccessedDate = Date.Now
                    If DocumentDate < NullDate Then DocumentDate = Date.Now
                    If ModifiedDate < NullDate Then ModifiedDate = Date.Now
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Property Note() As String
        Get
            Return nz(DocumentTable.fldDocumentNote, "")
        End Get

        Set(ByVal Value As String)
            DocumentTable.fldDocumentNote = Value
        End Set
    End Property
    Public Property ProjectID() As Integer?
        Get
            Return nz(DocumentTable.fldDocumentProjectID, 0)
        End Get
        Set(ByVal Value As Integer?)
            ' Nothing becomes 0 before the comparison, so clearing the project stores 0. Unlike
            ' ContactID, the move is flagged only for a document with a positive ID.
            Value = Value.GetValueOrDefault
            If Value <> ProjectID Then
                DocumentTable.fldDocumentProjectID = Value
                If DocumentID > 0 Then
                    NeedsMoved = True
                    UpdatePath()
                End If
            End If
        End Set
    End Property
    Public Property FileType() As String
        Get
            Return nz(DocumentTable.fldDocumentFileType, "")
        End Get
        Set(ByVal Value As String)
            DocumentTable.fldDocumentFileType = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared paperclip icon; CreateAttachmentOverEmail scales it to 10x10.
    ''' </summary>
    Private Shared _AttachmentImage As Image = My.Resources.Icon_PaperClip

    Public Property AccessedDate() As Date
        Get
            Return nz(DocumentTable.fldDocumentAccessedDate, NullDate)
        End Get

        Set(ByVal Value As Date)
            If Value > #1/1/1970# Then
                DocumentTable.fldDocumentAccessedDate = Value
            Else
                DocumentTable.fldDocumentAccessedDate = #1/1/1970#
            End If
        End Set
    End Property
    ''' <summary>
    ''' Time the last background refresh in UpdateModifiedDate finished; it limits refreshes to one
    ''' per 10 seconds.
    ''' </summary>
    Private lastUpdate As DateTime?
    ''' <summary>
    ''' Starts as True and is only ever set to True, by the refresh task's Finally block.
    ''' </summary>
    Private updatedSinceLoad As Boolean = True
    Public Property ModifiedDate() As Date
        Get
            ' The refresh runs on a task, so this read still returns the value stored before the
            ' refresh.
            If Not updatedSinceLoad Then
                UpdateModifiedDate()
            End If
            Return nz(DocumentTable.fldDocumentModifiedDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value > #1/1/1970# Then
                DocumentTable.fldDocumentModifiedDate = Value
            Else
                DocumentTable.fldDocumentModifiedDate = #1/1/1970#
            End If
        End Set
    End Property

    Public Property FileTypeID() As Integer?
        Get
            Return nz(DocumentTable.fldDocumentFileTypeID, 0)
        End Get
        Set(ByVal Value As Integer?)
            ' Nothing is treated as 0 in the comparison, so changing from Nothing to 0 does
            ' nothing.
            If nz(Value, 0) <> FileTypeID Then
                ' A nonzero ID sets the archive date from the current DocumentDate plus the first
                ' category entry's intervals: 3/15/2020 with 7 years and 0 months gives 3/15/2027.
                ' A later DocumentDate change does not recompute it.
                If Value Then
                    Dim catMan As New DocCategoryManager(CInt(nz(Value, 0)))
                    ArchiveDate = DocumentDate.AddYears(catMan(0).ArchiveYearInterval).AddMonths(catMan(0).ArchiveMonthInterval)
                End If
                DocumentTable.fldDocumentFileTypeID = Value
                NeedsMoved = True
                UpdatePath()
            End If
        End Set
    End Property

    Public ReadOnly Property DisplayFileName As String
        Get
            ' A Nothing HasAttachment counts as no attachment.
            Dim hasAttach = If(HasAttachment.GetValueOrDefault, " (Attachment)", String.Empty)
            Return $"{FileName}{hasAttach}"
        End Get
    End Property

    Public Property FileName() As String
        Get
            ' The getter returns the cleaned name. The setter compares against that cleaned name
            ' and stores the cleaned value.
            Return MakeStringPathFriendly(nz(DocumentTable.fldDocumentFileName, ""))
        End Get

        Set(ByVal Value As String)
            If Value <> FileName Then
                DocumentTable.fldDocumentFileName = MakeStringPathFriendly(Value)
                NeedsMoved = True
            End If
        End Set
    End Property

    Public Property FileNameNoExt() As String
        Get
            ' Reads the raw column, not the cleaned FileName, and cuts at the last dot:
            ' "report.v2.pdf" gives "report.v2".
            If nz(DocumentTable.fldDocumentFileName, "").Contains(".") Then
                Return nz(DocumentTable.fldDocumentFileName.Substring(0, DocumentTable.fldDocumentFileName.LastIndexOf(".")), "")
            End If
            Return nz(DocumentTable.fldDocumentFileName, "")
        End Get

        Set(ByVal Value As String)
            ' The setter appends the separately stored FileExtension and stores the result without
            ' cleaning it through MakeStringPathFriendly.
            If FileName <> Value & FileExtension Then
                DocumentTable.fldDocumentFileName = Value & FileExtension
                NeedsMoved = True
            End If
        End Set
    End Property
    Public Property FileExtension() As String
        Get
            Return nz(DocumentTable.fldDocumentFileExtension, "")
        End Get
        Set(ByVal Value As String)
            ' Flags a move on every assignment, even when the extension is unchanged.
            DocumentTable.fldDocumentFileExtension = Value
            NeedsMoved = True
        End Set
    End Property


    Public Property SentToTimeCard() As Boolean
        Get
            Return nz(DocumentTable.fldSentToTimeCard, False)
        End Get
        Set(ByVal Value As Boolean)
            DocumentTable.fldSentToTimeCard = Value
        End Set
    End Property
    Public Property ScanPath() As String
        Get
            Return nz(DocumentTable.fldDocumentScanPath, "")
        End Get

        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as "", so assigning "" to an unset column
            ' changes nothing and does not flag a move.
            If DocumentTable.fldDocumentScanPath <> Value Then
                DocumentTable.fldDocumentScanPath = Value
                NeedsMoved = True
            End If
        End Set
    End Property
    Public Property ActionDate() As Date
        Get
            Return nz(DocumentTable.fldDocumentActionDate, NullDate)
        End Get
        Set(ByVal value As Date)
            If value > #1/1/1970# Then
                DocumentTable.fldDocumentActionDate = value
            Else
                DocumentTable.fldDocumentActionDate = #1/1/1970#
            End If
        End Set
    End Property
    Public Property ArchiveDate() As Date
        Get
            Return nz(DocumentTable.fldDocumentArchiveDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value > #1/1/1970# Then
                DocumentTable.fldDocumentArchiveDate = Value
            Else
                DocumentTable.fldDocumentArchiveDate = #1/1/1970#
            End If
        End Set
    End Property
    Public Property AssignedStaffID() As Integer
        Get
            Return nz(DocumentTable.fldDocumentAssignedStaffID, 0)
        End Get
        Set(ByVal Value As Integer)
            DocumentTable.fldDocumentAssignedStaffID = Value
        End Set
    End Property


    Public Property Year() As Integer?
        Get
            Return nz(DocumentTable.fldDocumentYear, 0)
        End Get
        Set(ByVal Value As Integer?)
            If nz(Value, 0) <> Year Then
                DocumentTable.fldDocumentYear = Value
                NeedsMoved = True
                ' The move is flagged for any change, but the path is recomputed only for
                ' four-digit years. A value of 0, 25 or Nothing is stored without calling
                ' UpdatePath.
                If Value > 999 AndAlso Value < 10000 Then
                    UpdatePath()
                End If
            End If
        End Set
    End Property
    Public Property OutlookEntryID() As String
        Get
            Return nz(DocumentTable.fldOutlookEntryID, "")
        End Get
        Set(ByVal value As String)
            DocumentTable.fldOutlookEntryID = value
        End Set
    End Property
    Public Property UploadDate() As Date
        Get
            Return nz(DocumentTable.UploadDate, NullDate)
        End Get
        Set(ByVal Value As Date)
            If Value > #1/1/1970# Then
                DocumentTable.UploadDate = Value
            Else
                DocumentTable.UploadDate = #1/1/1970#
            End If
        End Set
    End Property
    Public Property PortalID() As Integer
        Get
            ' Bypasses DocumentTable and queries tblDocuments by ID on every read; the setter
            ' writes straight to the database, outside the row object.
            Return nz(DLookup("PortalID", "tblDocuments", "fldDocumentID = " & DocumentID), 0)
        End Get
        Set(ByVal Value As Integer)
            RunSQL(String.Format("UPDATE tblDocuments SET PortalID = {0} WHERE fldDocumentID = {1}", Value, DocumentID))
        End Set
    End Property

    Public Property Portal2ID() As Integer
        Get
            Return nz(DocumentTable.Portal2ID, 0)
        End Get
        Set(value As Integer)
            DocumentTable.Portal2ID = value
        End Set
    End Property


    Public ReadOnly Property CategoryString() As String
        Get
            Return DataStoreRepository.GetCategoryDescription(FileTypeID.Value)
        End Get
    End Property

    Public ReadOnly Property YearProjectString() As String
        Get
            If ProjectID > 0 Then
                Return DataStoreRepository.GetProjectDisplayAs(ProjectID.Value)
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property ProjectString() As String
        Get
            If ProjectID > 0 Then
                Return DataStoreRepository.GetProjectDisplayAsNoYear(ProjectID.Value)
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property IconImage() As Image
        Get
            Return DataStoreRepository.GetIconImage(FileExtension)
        End Get
    End Property
    Public Property YearString() As String
        Get
            ' Returns the year as text ("2023"), and "" for 0 or Nothing.
            If Year Then
                If Year <> 0 Then
                    Return Year
                End If
            End If
            Return ""
        End Get
        Set(ByVal MyValue As String)
            Dim val As Integer
            ' Text that does not parse leaves val at 0, so the Year setter stores 0.
            Integer.TryParse(MyValue, val)
            Year = val
        End Set
    End Property

    Public Property AssignmentID() As Integer
        Get
            Return nz(DocumentTable.fldDocumentAssignmentID, 0)
        End Get
        Set(ByVal Value As Integer)
            DocumentTable.fldDocumentAssignmentID = Value
        End Set
    End Property

    Public ReadOnly Property StaffString() As String
        Get
            ' A document with no staff ID shows "OTX".
            If EmployeeID = 0 Then
                Return "OTX"
            Else
                Return GetStaffInitials(EmployeeID) & " - " & GetStaffFullName(EmployeeID)
            End If
        End Get
    End Property
    ''' <summary>
    ''' The document date as short date text (DocumentManager.AddFilter compares a search text with it).
    ''' </summary>
    Public ReadOnly Property ApproximateDocumentDate() As String
        Get
            Return DocumentDate.ToShortDateString
        End Get
    End Property
    Public ReadOnly Property ModifiedString() As String
        Get
            ' Starts a possible background refresh, so the date shown may be the one stored before
            ' that refresh completes.
            UpdateModifiedDate()
            If IsMissing Then Return "(Missing)"
            ' Prefers the stored modified date and falls back to the file's last write time only
            ' when the column is empty.
            Dim moddate = Function() If(DocumentTable.fldDocumentModifiedDate.HasValue,
                                        DocumentTable.fldDocumentModifiedDate.Value,
                                        PhysicalFile.LastWriteTime)
            Dim procDateStr As String = DateTimeFormatInfo.CurrentInfo.ShortDatePattern
            ' Shortens the culture's pattern: "MM/dd/yyyy" becomes "M/dd/yy", so March 5, 2024
            ' shows as "3/05/24"; "dd" is left alone.
            procDateStr = procDateStr.Replace("MM", "M").Replace("yyyy", "yy")
            Return moddate.Invoke.ToString(procDateStr)
        End Get
    End Property

    Public ReadOnly Property DisplayPath() As String
        Get
            ' UpdatePath strips the trailing backslash from ScanPath, so this join does not double
            ' it.
            Return ScanPath & "\" & FileName
        End Get
    End Property
    Public ReadOnly Property PhysicalLocation() As String
        Get
            Dim path = nz(DocumentTable.fldDocumentPath, "")
            ' For the "#" form this returns the middle segment when that file exists, and
            ' otherwise the whole stored string with its "#" marks. A plain path is returned with
            ' no existence check.
            If (path.Contains("#")) Then
                Dim physPath = path.Split("#")(1)
                If File.Exists(physPath) Then Return physPath
                If IO.File.Exists(path) Then
                    Return path
                Else
                    Return path
                End If
            Else
                Return path
            End If
        End Get
    End Property
    Public ReadOnly Property PhysicalFile() As FileInfo
        Get
            ' Each read evaluates PhysicalLocation again and builds a new FileInfo, so callers
            ' that read PhysicalFile several times repeat the file checks.
            If PhysicalLocation = "" OrElse Not PhysicalLocation.IsValidFileName Then Return Nothing
            Return New FileInfo(PhysicalLocation)
        End Get
    End Property

    Public ReadOnly Property ProjectDescriptionID() As Integer
        Get
            If ProjectID = 0 Then Return 0
            Return DataStoreRepository.GetProjectDescID(ProjectID.Value)
        End Get
    End Property

    Public ReadOnly Property ProjectAlias() As String
        Get
            If ProjectID = 0 Then Return ""
            Return DataStoreRepository.GetProjectAlias(ProjectID.Value)
        End Get
    End Property

    Public ReadOnly Property FutureDocumentPath() As String
        Get
            ' Always uses False as the last argument, whatever IsProFile is.
            Dim newPath As String = GetDocumentFolderPath(ContactID, ProjectID, , FileTypeID, Year, False)
            Return newPath.Combine(FileName)
        End Get
    End Property

    Public ReadOnly Property FileSize() As Integer
        Get
            If Not IsMissing() Then
                Return PhysicalFile.Length
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property FileSizeString() As String
        Get
            If FileSize = 0 Then Return ""
            Dim MyNewValue As Double = FileSize
            Dim myString As String
            ' The thresholds are strictly greater-than: 1024 bytes shows "1024.00 bytes", 1536
            ' shows "1.50 KB", 5,242,880 shows "5.00 MB". The digits after the point follow the
            ' culture's default for "F".
            If MyNewValue > 1024 ^ 3 Then
                MyNewValue = MyNewValue / 1024 / 1024 / 1024
                myString = String.Format("{0:F} GB", MyNewValue)
            ElseIf MyNewValue > 1024 ^ 2 Then
                MyNewValue = MyNewValue / 1024 / 1024
                myString = String.Format("{0:F} MB", MyNewValue)
            ElseIf MyNewValue > 1024 Then
                MyNewValue = MyNewValue / 1024
                myString = String.Format("{0:F} KB", MyNewValue)
            Else
                myString = String.Format("{0:F} bytes", MyNewValue)
            End If
            Return myString
        End Get
    End Property

    Public Property HasAttachment As Boolean?
        Get
            Return DocumentTable.fldDocumentHasAttachment
        End Get
        Set(value As Boolean?)
            DocumentTable.fldDocumentHasAttachment = value
        End Set
    End Property

    Private _PortalStatus As PortalStatus = PortalStatus.NoStatus
    Public Property PortalCurrentStatus As PortalStatus
        Get
            ' A nonzero PortalID forces UploadComplete, and that status sticks: once set, the
            ' database is not queried again. Any other status is replaced on the next read
            ' whenever PortalID is nonzero.
            If _PortalStatus <> PortalStatus.UploadComplete AndAlso PortalID <> 0 Then
                _PortalStatus = PortalStatus.UploadComplete
            End If
            Return _PortalStatus
        End Get
        Set(value As PortalStatus)
            _PortalStatus = value
        End Set
    End Property
    Private _Portal2Status As PortalStatus = PortalStatus.NoStatus
    Public Property Portal2CurrentStatus As PortalStatus
        Get
            ' Same rule as PortalCurrentStatus, but it reads Portal2ID from the row instead of
            ' querying the database.
            If _Portal2Status <> PortalStatus.UploadComplete AndAlso Portal2ID <> 0 Then
                _Portal2Status = PortalStatus.UploadComplete
            End If
            Return _Portal2Status
        End Get
        Set(value As PortalStatus)
            _Portal2Status = value
        End Set
    End Property

    Private ReadOnly Property ClearImage As Drawing.Bitmap
        Get
            ' Built once per instance as a 14x14 fully transparent bitmap and reused afterwards.
            If _clearImage Is Nothing Then
                Dim ci = New Drawing.Bitmap(14, 14)
                Using g = System.Drawing.Graphics.FromImage(ci)
                    g.Clear(Color.Transparent)
                End Using
                _clearImage = ci
            End If
            Return _clearImage
        End Get
    End Property
    Private _clearImage As Drawing.Bitmap

    Private ReadOnly Property ErrorImage As Drawing.Bitmap
        Get
            If _errorImage Is Nothing Then
                ' Scaled to 14x14 once per instance and cached.
                Dim ei = New Drawing.Bitmap(My.Resources.error_trans, 14, 14)
                _errorImage = ei
            End If
            Return _errorImage
        End Get
    End Property
    Private _errorImage As Drawing.Bitmap

    Public ReadOnly Property SyncedToPortal As Image
        Get
            ' Any status other than NoStatus, UploadComplete or UploadFailed gets the transparent
            ' image, so every result is an image rather than Nothing.
            If PortalCurrentStatus = PortalStatus.NoStatus Then
                Return My.Resources.waiting_14x14
            ElseIf PortalCurrentStatus = PortalStatus.UploadComplete Then
                Return My.Resources.paid_14x14
            ElseIf PortalCurrentStatus = PortalStatus.UploadFailed Then
                Return ErrorImage
            Else
                Return ClearImage
            End If
        End Get
    End Property
    Public ReadOnly Property SyncedToPortal2 As Image
        Get
            If Portal2CurrentStatus = PortalStatus.NoStatus Then
                Return My.Resources.waiting_14x14
            ElseIf Portal2CurrentStatus = PortalStatus.UploadComplete Then
                Return My.Resources.paid_14x14
            ElseIf Portal2CurrentStatus = PortalStatus.UploadFailed Then
                Return ErrorImage
            Else
                Return ClearImage
            End If
        End Get
    End Property
#Region "Methods"
    Private Shared Sub RaiseDateChanged(sender As Document)
        RaiseEvent DocumentDateChanged(sender, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shared by all documents, so saves from the OpenDocument thread, refresh tasks and
    ''' ForceUpdateModifiedDate never call SaveItem at the same time.
    ''' </summary>
    Private Shared _docSyncLock As New Object
    Private Function CreateAttachmentOverEmail() As Image
        ' Scales the paperclip to 10x10 and draws it at (7,1) over a 16x16 copy of the file-type
        ' icon.
        Dim _attach = New Bitmap(_AttachmentImage, New Drawing.Size(10, 10))
        Dim _img = New Bitmap(DataStoreRepository.GetIconImage(FileExtension), New Drawing.Size(16, 16))
        Dim _g As Graphics = Graphics.FromImage(_img)
        _g.DrawImage(_attach, New PointF(7, 1))
        Return _img
    End Function
    Public Sub OpenDocument()
        ' A missing file shows a message unless the UI is disabled, then stops; nothing is saved.
        If IsMissing Then
            If Not Utility.DisableUI Then
                MsgBox("This file appears to have been moved or deleted.", vbOKOnly + vbInformation, "File Missing")
            End If
            Return
        End If
        Dim fi = PhysicalFile
        ' Set only in memory here; it is persisted only if the background thread later calls
        ' TrySave.
        AccessedDate = Date.Now
        Try
            PoolOfThreads.CreateThread(Sub()
                                           Try
                                               ' Opens the file through its shell association and
                                               ' blocks this thread until the program exits.
                                               ' Process.Start can return Nothing when no new
                                               ' process starts, and then nothing is saved.
                                               Dim proc As Process = Process.Start(fi.FullName)
                                               If (proc IsNot Nothing AndAlso Not proc.HasExited) Then proc.WaitForExit()
                                               ' Skipped if the document was disposed or the file
                                               ' vanished while it was open, because both would
                                               ' break the reads and writes below.
                                               If (proc IsNot Nothing AndAlso Not IsDisposed AndAlso PhysicalFile.Exists) Then
                                                   DocumentTable.fldDocumentModifiedDate = PhysicalFile.LastWriteTime
                                                   TrySave()
                                                   RaiseDateChanged(Me)
                                               End If
                                           Catch ex As Exception
                                               If Not Utility.DisableUI Then
                                                   MsgBox("There was an error accessing this file" & vbCrLf & vbCrLf & ex.Message, vbOKOnly + vbInformation, "Error accessing file")
                                               End If
                                               HandleExceptionXML(ex)
                                           End Try
                                       End Sub, "").Start()
        Catch ex As Exception
            ' This catch handles failures creating or starting the thread; errors raised inside
            ' the thread are handled by the inner catch.
            If Not Utility.DisableUI Then
                MsgBox("There was an error accessing this file" & vbCrLf & vbCrLf & ex.Message, vbOKOnly + vbInformation, "Error accessing file")
            End If
            HandleExceptionXML(ex)
        End Try
    End Sub

    Public Sub UpdatePath(Optional ByVal updateDocPath As Boolean = False)
        ' Does nothing for unsaved documents or missing files.
        If DocumentID = 0 OrElse IsMissing Then Return
        If updateDocPath Then
            ' Rewrites the stored path into the "name#folder\name#" form. This does not move the
            ' file, and the DocumentPath setter refreshes the dates from wherever the file now
            ' resolves.
            DocumentPath = $"{FileName}#{GetDocumentFolderPath(ContactID, ProjectID, , FileTypeID, Year, False)}\{FileName}#"
        End If
        ScanPath = GetDocumentFolderPath(ContactID, ProjectID, , FileTypeID, Year, IsProFile)
        ' Removes one trailing backslash: "C:\Docs\Acme\" becomes "C:\Docs\Acme". The ScanPath
        ' setter flags a move if the value changed.
        ScanPath = If(ScanPath.Substring(ScanPath.Length - 1) = "\",
                      ScanPath.Substring(0, ScanPath.Length - 1), ScanPath)
    End Sub

    Public Sub ForceUpdateModifiedDate()
        ' Runs synchronously with no throttle and raises DocumentDateChanged, unlike
        ' UpdateModifiedDate.
        If IsMissing Then Return
        DocumentTable.fldDocumentModifiedDate = PhysicalFile.LastWriteTime
        TrySave()
        RaiseDateChanged(Me)
    End Sub

    Public Sub UpdateModifiedDate()
        ' Refreshes when no modified date is stored, or when updatedSinceLoad is False and the
        ' last refresh is absent or more than 10 seconds old. With lastUpdate at 12:00:00, a call
        ' at 12:00:08 is skipped and one at 12:00:11 runs. lastUpdate is set only when the task
        ' ends, so calls made before then each start a task.
        If DocumentTable.fldDocumentModifiedDate Is Nothing OrElse
            (
                Not updatedSinceLoad AndAlso (lastUpdate Is Nothing OrElse
                (DateTime.Now.Subtract(lastUpdate.Value).TotalSeconds > 10))
            ) Then
            Task.Factory.Start(Sub()
                                   Try
                                       ' Checks IsDisposed first because Dispose clears
                                       ' DocumentTable, which the task would otherwise
                                       ' dereference.
                                       If IsDisposed Then Return
                                       If Not IsMissing Then
                                           DocumentTable.fldDocumentModifiedDate = PhysicalFile.LastWriteTime
                                           TrySave()
                                       End If
                                   Catch ex2 As Exception
                                   Finally
                                       ' Runs even after a failure. The empty-date clause ignores
                                       ' the throttle, so a date that stays empty starts a new
                                       ' task on every call.
                                       lastUpdate = DateTime.Now
                                       updatedSinceLoad = True
                                   End Try
                               End Sub)
        End If
    End Sub

#End Region
    Private Sub TrySave()
        SyncLock _docSyncLock
            Try
                ' Failures are logged only when DebugLogging is on and are otherwise dropped, so
                ' callers never learn that a save failed.
                ManagerBase(Of Document).SaveItem(Me)
            Catch ex As Exception
                If RegistrySettings.DebugLogging Then
                    Logging.Log.Info(Logging.Log.App.PelriNorPro, Logging.Log.Category.Database, Logging.Log.EventType.Exception, ex.ToString)
                End If
            End Try
        End SyncLock
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The row is released only on an explicit dispose; disposedValue is set on both paths.
        If Not Me.disposedValue Then
            If disposing Then
                DocumentTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region

    Public Function CompareTo(other As Document) As Integer Implements IComparable(Of Document).CompareTo
        ' Any document sorts after Nothing. Unsaved documents all have ID 0 and compare as equal.
        If other Is Nothing Then Return 1
        Return Me.DocumentID.CompareTo(other.DocumentID)
    End Function
End Class
