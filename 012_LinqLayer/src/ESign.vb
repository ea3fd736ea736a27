' Wraps e-signature template rows for editing and saves them through a list manager.
' ESignTemplateInfo holds a late-bound row in DataSource. Each public property reads the row
' through nz and caches the result in a private backing field. Each setter writes back only when
' the value differs and then sets HasChanged. ESignTemplateInfoManager loads every row of
' db.ESignTemplates into wrappers, inserts wrappers whose Identity is still 0 on Save, and deletes
' either the wrapped row or the row found by its ID. Save and Delete both depend on Identity,
' which stays 0 until the row carries an ID.
Imports System.ComponentModel
#Region "ESign"
Public Class ESignTemplateInfo
    Inherits ManagedDTO
    ''' <summary>
    ''' Any object is accepted, and its members are resolved at run time, so it must expose Name,
    ''' DocumentPath, DocumentName, Template, ID, RequirePIN, FailAfter3Attempts and SpouseRequired,
    ''' or the property calls fail when they run.
    ''' </summary>
    Public Sub New(dataSource As Object)
        Me.DataSource = dataSource
    End Sub
    Public Sub New()
        ' A new wrapper starts on a fresh ESignTemplate, so its Identity is 0 and the manager's
        ' Save inserts it.
        Me.DataSource = New ESignTemplate
    End Sub

    Private _DataSource As Object
    Public Overrides Property DataSource As Object
        Get
            Return _DataSource
        End Get
        Set(value As Object)
            _DataSource = value
        End Set
    End Property

    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return ObjectID
        End Get
    End Property

    ''' <summary>
    ''' Holds the last value read from DataSource.Name; it is what Name returns once DataSource is
    ''' Nothing, for example after Dispose.
    ''' </summary>
    Dim __name As String
    Private Property _name As String
        Get
            Return __name
        End Get
        Set(value As String)
            __name = value
        End Set
    End Property

    Public Property Name As String
        Get
            If DataSource IsNot Nothing Then
                _name = nz(DataSource.Name, "")
            End If
            Return _name
        End Get
        Set(value As String)
            If DataSource IsNot Nothing Then
                ' The Is Nothing test writes the value whenever the stored Name is Nothing, even
                ' if the <> comparison found the two equal; an equal value otherwise leaves
                ' HasChanged untouched.
                If value <> DataSource.Name OrElse DataSource.Name Is Nothing Then
                    DataSource.Name = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property

    Dim __documentPath As String
    Private Property _documentPath As String
        Get
            Return __documentPath
        End Get
        Set(value As String)
            __documentPath = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same read-and-cache and write-only-on-change rule as Name.
    ''' </summary>
    Public Property DocumentPath As String
        Get
            If DataSource IsNot Nothing Then
                _documentPath = nz(DataSource.DocumentPath, "")
            End If
            Return _documentPath
        End Get
        Set(value As String)
            If DataSource IsNot Nothing Then
                If value <> DataSource.DocumentPath OrElse DataSource.DocumentPath Is Nothing Then
                    DataSource.DocumentPath = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property

    Dim __documentName As String
    Private Property _documentName As String
        Get
            Return __documentName
        End Get
        Set(value As String)
            __documentName = value
        End Set
    End Property
    Public Property DocumentName As String
        Get
            If DataSource IsNot Nothing Then
                _documentName = nz(DataSource.DocumentName, "")
            End If
            Return _documentName
        End Get
        Set(value As String)
            If DataSource IsNot Nothing Then
                If value <> DataSource.DocumentName OrElse DataSource.DocumentName Is Nothing Then
                    DataSource.DocumentName = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property


    Dim __template As String
    Private Property _template As String
        Get
            Return __template
        End Get
        Set(value As String)
            __template = value
        End Set
    End Property
    Public Property Template As String
        Get
            If DataSource IsNot Nothing Then
                _template = nz(DataSource.Template, "")
            End If
            Return _template
        End Get
        Set(value As String)
            If DataSource IsNot Nothing Then
                If value <> DataSource.Template OrElse DataSource.Template Is Nothing Then
                    DataSource.Template = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property

    Dim _identity As Integer
    Public Property ObjectID As Integer
        Get
            ' The ID is read only while the cache is 0; once DataSource.ID is nonzero it is kept,
            ' even if DataSource is later replaced.
            If _identity = 0 And DataSource IsNot Nothing Then
                _identity = DataSource.ID
            End If
            Return _identity
        End Get
        Set(value As Integer)
            ' Identity comes only from the row, so assigning ObjectID throws.
            Throw New NotImplementedException
        End Set
    End Property

    Dim _requirePIN As Boolean
    Public Property RequirePIN As Boolean
        Get
            If DataSource IsNot Nothing Then
                _requirePIN = nz(DataSource.RequirePIN, False)
            End If
            Return _requirePIN
        End Get
        Set(value As Boolean)
            If DataSource IsNot Nothing Then
                ' Comparing against the getter rereads the row, so the test uses the stored value
                ' rather than the cached one.
                If RequirePIN <> value Then
                    ' Turning the PIN off also turns FailAfter3Attempts off, so attempt limiting
                    ' never stays on without a PIN. Example: with both True, setting RequirePIN
                    ' False first sets FailAfter3Attempts False and then writes RequirePIN.
                    If value = False AndAlso FailAfter3Attempts Then
                        Me.FailAfter3Attempts = False
                    End If
                    DataSource.RequirePIN = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property
    Dim _failAfter3Attempts As Boolean
    Public Property FailAfter3Attempts As Boolean
        Get
            If DataSource IsNot Nothing Then
                _failAfter3Attempts = nz(DataSource.FailAfter3Attempts, False)
            End If
            Return _failAfter3Attempts
        End Get
        Set(value As Boolean)
            If DataSource IsNot Nothing Then
                If FailAfter3Attempts <> value Then
                    ' Enabling the limit forces RequirePIN on first; that nested setter receives
                    ' True and so does not touch FailAfter3Attempts, which means the two setters
                    ' never loop.
                    If value = True AndAlso RequirePIN = False Then
                        Me.RequirePIN = True
                    End If
                    DataSource.FailAfter3Attempts = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property

    Dim _spouseRequired As Boolean
    Public Property SpouseRequired As Boolean
        Get
            If DataSource IsNot Nothing Then
                _spouseRequired = nz(DataSource.SpouseRequired, False)
            End If
            Return _spouseRequired
        End Get
        Set(value As Boolean)
            If DataSource IsNot Nothing Then
                If SpouseRequired <> value Then
                    DataSource.SpouseRequired = value
                    HasChanged = True
                End If
            End If
        End Set
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' The row is dropped only on the first call. Afterwards the getters return their last cached
    ''' values because DataSource is Nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            ' set large fields to null.
            Me.DataSource = Nothing
        End If
        Me.disposedValue = True
    End Sub


#End Region
End Class
Public Class ESignTemplateInfoManager
    Inherits IRefreshableList(Of ESignTemplateInfo)
    Implements IDisposable

    Public Sub New()
        ' The list is filled as soon as the manager is built.
        Load()
    End Sub

    Public Overrides Function AddNew() As ESignTemplateInfo
        Dim itm As New ESignTemplateInfo
        Add(itm)
        Return itm
    End Function

    Public Overrides Sub Delete(itm As ESignTemplateInfo)
        ' Rows never saved (Identity 0) or owned by another manager are only removed from this
        ' list; nothing is deleted in the store.
        If itm.Identity <> 0 AndAlso itm.ManagerGuid = Me.Guid Then
            RaiseDeleted(itm)
            Try
                ' If passing the wrapped row throws, the catch deletes the db.ESignTemplates row
                ' with the same ID, or nothing if there is no such row.
                db.ESignTemplates.DeleteOnSubmit(itm.DataSource)
            Catch ex As Exception
                Dim rec = db.ESignTemplates.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If rec IsNot Nothing Then
                    db.ESignTemplates.DeleteOnSubmit(rec)
                End If
            End Try

            ' Each Delete is submitted on its own, right away.
            SubmitChanges(db)
        End If
        Remove(itm)
    End Sub

    Public Overrides Sub Save()
        ' Items are submitted one at a time, so an exception stops the loop and leaves earlier
        ' items already stored.
        For Each itm In Me
            Save(itm)
        Next
    End Sub

    Public Overrides Sub Save(itm As ESignTemplateInfo)
        If itm.HasChanged Then
            ' This is taken before submitting, since Identity is read from the row's ID and an
            ' insert can fill it in.
            Dim isNew = (itm.Identity = 0)
            If isNew Then
                db.ESignTemplates.InsertOnSubmit(itm.DataSource)
            End If
            Try
                SubmitChanges(db)
            Catch ex As Exception
                ' A failed insert is rethrown. For an existing record, the stored row is
                ' reread, the values are copied onto it and submitted again; a second failure
                ' goes to the caller.
                If isNew Then
                    Throw ex
                End If
                Dim rec = db.ESignTemplates.FirstOrDefault(Function(x) x.ID = itm.Identity)
                If rec Is Nothing Then Throw ex
                rec.Name = itm.Name
                rec.DocumentPath = itm.DocumentPath
                rec.Template = itm.Template
                rec.DocumentName = itm.DocumentName
                rec.RequirePIN = itm.RequirePIN
                rec.FailAfter3Attempts = itm.FailAfter3Attempts
                rec.SpouseRequired = itm.SpouseRequired
                SubmitChanges(db)
            End Try
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MyBase.Dispose()
    End Sub

    Public Sub Load()
        Clear()
        ' The lambda runs at once. If InitialLoad is False it calls RefreshDataContext first; it
        ' then sets InitialLoad False, so every later Load refreshes before wrapping each row in a
        ' new ESignTemplateInfo.
        AddRange((Function()
                      If InitialLoad = False Then
                          RefreshDataContext()
                      End If
                      InitialLoad = False
                      Return (From x In db.ESignTemplates).Select(Function(x) New ESignTemplateInfo(x)).ToList
                  End Function)())
    End Sub
End Class
#End Region
