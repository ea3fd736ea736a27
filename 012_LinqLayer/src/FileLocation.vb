''' <summary>
''' Wraps ProFile and Lacerte file-location rows from a LINQ to SQL data context so that callers get
''' non-null values and real edits set a HasChanged flag. Each wrapper has a manager list that loads
''' a company's rows, adds new ones, deletes rows and saves them. A manager's constructor fills the
''' list from its own data context and keeps that context until Dispose, so only that manager tracks
''' the loaded rows. AddNew appends a wrapper whose row is not in the database yet. Save submits
''' only flagged wrappers: it inserts rows whose ID is still 0 and relies on the context's change
''' tracking for rows it loaded.
''' </summary>
Public Class ProFileFilePath
    Public Property ProFileFileLocations As ProFileFileLocation
    ''' <summary>
    ''' True for a wrapper built around a new row and False, the Boolean default, for one built
    ''' around a loaded row; the setters below set it only when the value really differs, and
    ''' nothing in this class clears it.
    ''' </summary>
    Public Property HasChanged As Boolean

    Public Sub New()
        ProFileFileLocations = New ProFileFileLocation
        ' Flagged at once so that the manager's Save(itm) inserts the new row even if no property
        ' is ever set.
        HasChanged = True
    End Sub

    ''' <summary>
    ''' Wraps a row the manager loaded; HasChanged stays False until a setter sees a different
    ''' value.
    ''' </summary>
    Public Sub New(tbl As ProFileFileLocation)
        ProFileFileLocations = tbl
    End Sub

    Public Property ID As Integer
        Get
            Return ProFileFileLocations.ID
        End Get
        Set(value As Integer)
            ' Writing ID leaves HasChanged alone; the managers treat ID 0 as a row that has not
            ' been inserted.
            ProFileFileLocations.ID = value
        End Set
    End Property

    Public Property CompanyID As Integer
        Get
            Return nz(ProFileFileLocations.CompanyID, 0)
        End Get
        Set(value As Integer)
            ' CompanyID is written without a comparison and without setting HasChanged, unlike the
            ' properties below.
            ProFileFileLocations.CompanyID = value
        End Set
    End Property

    Public Property SyncToProFile As Boolean
        Get
            Return nz(ProFileFileLocations.SyncToProFile, False)
        End Get
        Set(value As Boolean)
            ' Compares with the value the getter returns rather than the raw column, so setting
            ' the value it already reads leaves HasChanged untouched.
            If SyncToProFile <> value Then
                ProFileFileLocations.SyncToProFile = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FileLocation As String
        Get
            Return nz(ProFileFileLocations.ProFileFilePath, "")
        End Get
        Set(value As String)
            If FileLocation <> value Then
                ProFileFileLocations.ProFileFilePath = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property EntityDescription As String
        Get
            ' A row with ID 0 returns the literal "(Collection)"; any other row is described by
            ' its tax type.
            If ID = 0 Then
                Return "(Collection)"
            Else
                Return nz(Me.ProFileFileLocations.ProFileTaxType, "")
            End If
        End Get
    End Property
    Public ReadOnly Property lstEntityIDs As List(Of Integer)
        Get
            ' Rebuilt from the EntityIDs string on every read, so it always follows the current
            ' string; nothing here writes the list back to EntityIDs.
            Return GetIntListFromDelimitedString(EntityIDs)
        End Get
    End Property
    Public Property EntityIDs As String
        Get
            Return nz(ProFileFileLocations.EntityIDs, "")
        End Get
        Set(value As String)
            If EntityIDs <> value Then
                ProFileFileLocations.EntityIDs = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property Year As Integer
        Get
            Return nz(ProFileFileLocations.Year, 0)
        End Get
        Set(value As Integer)
            If value <> Year Then
                ProFileFileLocations.Year = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ProFileTaxType As String
        Get
            Return nz(ProFileFileLocations.ProFileTaxType, "")
        End Get
        Set(value As String)
            If value <> ProFileTaxType Then
                ProFileFileLocations.ProFileTaxType = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property ProjectDescriptionID As Integer
        Get
            Return nz(ProFileFileLocations.ProjectDescriptionID, 0)
        End Get
        Set(value As Integer)
            If value <> ProjectDescriptionID Then
                ProFileFileLocations.ProjectDescriptionID = value
                HasChanged = True
            End If
        End Set
    End Property

End Class


''' <summary>
''' Follows the same wrapping and change-flag rules as ProFileFilePath, over a Lacerte row that has
''' a single EntityID as well as the EntityIDs string, and no Year or project fields.
''' </summary>
Public Class LacerteFilePath
    Public Property LacerteFileLocations As LacerteFileLocation
    Public Property HasChanged As Boolean

    Public Sub New()
        LacerteFileLocations = New LacerteFileLocation
        HasChanged = True
    End Sub

    Public Sub New(tbl As LacerteFileLocation)
        LacerteFileLocations = tbl
    End Sub

    Public Property ID As Integer
        Get
            Return LacerteFileLocations.ID
        End Get
        Set(value As Integer)
            LacerteFileLocations.ID = value
        End Set
    End Property

    Public Property EntityID As Integer
        Get
            Return nz(LacerteFileLocations.EntityID, 0)
        End Get
        Set(value As Integer)
            If EntityID <> value Then
                LacerteFileLocations.EntityID = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property CompanyID As Integer
        Get
            Return nz(LacerteFileLocations.CompanyID, 0)
        End Get
        Set(value As Integer)
            ' As in ProFileFilePath, CompanyID is set without setting HasChanged.
            LacerteFileLocations.CompanyID = value
        End Set
    End Property

    Public Property SyncToLacerte As Boolean
        Get
            Return nz(LacerteFileLocations.SyncToLacerte, False)
        End Get
        Set(value As Boolean)
            If SyncToLacerte <> value Then
                LacerteFileLocations.SyncToLacerte = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property FileLocation As String
        Get
            Return nz(LacerteFileLocations.LacerteFilePath, "")
        End Get
        Set(value As String)
            If FileLocation <> value Then
                LacerteFileLocations.LacerteFilePath = value
                HasChanged = True
            End If
        End Set
    End Property

    Public ReadOnly Property EntityDescription As String
        Get
            If ID = 0 Then
                Return "(Collection)"
            Else
                Return nz(Me.LacerteFileLocations.LacerteTaxType, "")
            End If
        End Get
    End Property
    Public ReadOnly Property lstEntityIDs As List(Of Integer)
        Get
            Return GetIntListFromDelimitedString(EntityIDs)
        End Get
    End Property
    Public Property EntityIDs As String
        Get
            Return nz(LacerteFileLocations.EntityIDs, "")
        End Get
        Set(value As String)
            If EntityIDs <> value Then
                LacerteFileLocations.EntityIDs = value
                HasChanged = True
            End If
        End Set
    End Property

    Public Property LacerteTaxType As String
        Get
            Return nz(LacerteFileLocations.LacerteTaxType, "")
        End Get
        Set(value As String)
            If value <> LacerteTaxType Then
                LacerteFileLocations.LacerteTaxType = value
                HasChanged = True
            End If
        End Set
    End Property

End Class


''' <summary>
''' Holds every ProFile location row of one company as wrappers and keeps the data context that
''' loaded them for its whole life, because inserts, updates and deletes all go through that same
''' context.
''' </summary>
Public Class ProFileFilePathManager ' Collection
    Inherits List(Of ProFileFilePath)
    Implements IManagerObject(Of ProFileFilePath), IDisposable


    Public Sub New(ByVal CompanyID As Integer)
        ' The context made here is released only in Dispose.
        db = New PelriNorDataContext(GetSQLConnectionString(120))

        ' The query runs as the loop enumerates it, and each row stays attached to db, which is
        ' what lets Save submit later edits to those rows.
        For Each tbl In (From x In db.ProFileFileLocations
                         Where x.CompanyID = CompanyID)

            Me.Add(New ProFileFilePath(tbl))

        Next
    End Sub


    Public Function AddNew() As ProFileFilePath Implements IManagerObject(Of ProFileFilePath).AddNew
        Dim tbl As New ProFileFilePath
        Me.Add(tbl)
        ' This does not write to the database until save is called.
        Return tbl
    End Function

    Public Sub Delete(itm As ProFileFilePath) Implements IManagerObject(Of ProFileFilePath).Delete
        ' A wrapper with ID 0 was never inserted, so it is only dropped from the list; otherwise
        ' the delete is submitted at once, before the list entry is removed.
        If itm.ID <> 0 Then
            db.ProFileFileLocations.DeleteOnSubmit(itm.ProFileFileLocations)
            Utility.SubmitChanges(db)
        End If

        Me.Remove(itm)
    End Sub

    Public Sub Save() Implements IManagerObject(Of ProFileFilePath).Save
        ' Each flagged item starts its own submit, and a submit sends every pending change in the
        ' context, so the first one may already write the others.
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Sub Save(itm As ProFileFilePath) Implements IManagerObject(Of ProFileFilePath).Save
        ' Unflagged items are skipped, and HasChanged is left as it is after the submit.
        If itm.HasChanged Then
            If itm.ID = 0 Then
                ' A new row has to be attached with InsertOnSubmit first, while rows loaded in the
                ' constructor are already tracked by db.
                db.ProFileFileLocations.InsertOnSubmit(itm.ProFileFileLocations)
            End If  ' Otherwise the changes are already written to the db behind the scenes.
            Utility.SubmitChanges(db)
        End If
    End Sub


#Region " IDisposable Support "

    Private db As PelriNorDataContext

    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes repeated Dispose calls harmless, and db is disposed only on the
        ' explicit path, not from a finalizer.
        If Not Me.disposedValue Then
            If disposing Then
                ' free unmanaged resources when explicitly called
                db.Dispose()
            End If

            ' release shared unmanaged resources
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
''' <summary>
''' Mirrors ProFileFilePathManager over the Lacerte table, with the same company filter, the same
''' context lifetime and the same ID 0 rule for insert and delete.
''' </summary>
Public Class LacerteFilePathManager ' Collection
    Inherits List(Of LacerteFilePath)
    Implements IManagerObject(Of LacerteFilePath), IDisposable


    Public Sub New(ByVal CompanyID As Integer)
        db = New PelriNorDataContext(GetSQLConnectionString(120))

        ' As in the ProFile manager, loaded rows stay attached to this manager's db, so later
        ' edits to them are submitted by Save.
        For Each tbl In (From x In db.LacerteFileLocations
                         Where x.CompanyID = CompanyID)

            Me.Add(New LacerteFilePath(tbl))

        Next
    End Sub


    Public Function AddNew() As LacerteFilePath Implements IManagerObject(Of LacerteFilePath).AddNew
        Dim tbl As New LacerteFilePath
        Me.Add(tbl)
        ' This does not write to the database until save is called.
        Return tbl
    End Function

    Public Sub Delete(itm As LacerteFilePath) Implements IManagerObject(Of LacerteFilePath).Delete
        ' Unsaved wrappers with ID 0 are only removed from the list; saved ones are deleted and
        ' submitted before removal.
        If itm.ID <> 0 Then
            db.LacerteFileLocations.DeleteOnSubmit(itm.LacerteFileLocations)
            Utility.SubmitChanges(db)
        End If

        Me.Remove(itm)
    End Sub

    Public Sub Save() Implements IManagerObject(Of LacerteFilePath).Save
        ' Each flagged item submits on its own, and any submit may carry pending changes of other
        ' items too.
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Sub Save(itm As LacerteFilePath) Implements IManagerObject(Of LacerteFilePath).Save
        If itm.HasChanged Then
            If itm.ID = 0 Then
                ' Only never-saved rows are inserted; edits to loaded rows are picked up by the
                ' submit below.
                db.LacerteFileLocations.InsertOnSubmit(itm.LacerteFileLocations)
            End If  ' Otherwise the changes are already written to the db behind the scenes.
            Utility.SubmitChanges(db)
        End If
    End Sub


#Region " IDisposable Support "

    Private db As PelriNorDataContext

    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Same guard as the ProFile manager: db is disposed once, and only when Dispose() is
        ' called explicitly.
        If Not Me.disposedValue Then
            If disposing Then
                ' free unmanaged resources when explicitly called
                db.Dispose()
            End If

            ' release shared unmanaged resources
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region

End Class
