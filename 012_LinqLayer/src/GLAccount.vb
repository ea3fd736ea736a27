''' <summary>
''' Wraps a general-ledger account row, exposing its description and current flag and marking edits
''' in HasChanged. GLAccountManager loads the rows from its own data context, optionally only
''' current ones, and saves or deletes items through that context, inserting those whose GLID is
''' still 0. Disposing the manager disposes the context.
''' </summary>
Public Class GLAccount

    Private _HasChanged As Boolean = False
    Private _glTable As valTblGLAccount

    Public Sub New()
        GLTable = New valTblGLAccount
        HasChanged = True
    End Sub
    Public Sub New(ByVal glTbl As valTblGLAccount)
        GLTable = glTbl
    End Sub

    Public Property HasChanged() As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    Public Property GLTable() As valTblGLAccount
        Get
            Return _glTable
        End Get
        Set(ByVal value As valTblGLAccount)
            _glTable = value
        End Set
    End Property

    Public ReadOnly Property GLID As Integer
        Get
            ' A value of 0 means the row has not been inserted yet; Save and Delete both branch on
            ' it.
            Return nz(GLTable.fldGLID, 0)
        End Get
    End Property

    Public Property GLDescription As String
        Get
            Return nz(GLTable.fldGLDescription, "")
        End Get
        Set(ByVal value As String)
            ' Descriptions are cut to 10 characters, so "Operating Expenses" is stored as
            ' "Operating ". A value of Nothing throws here, since Length is read first.
            If value.Length <= 10 Then
                GLTable.fldGLDescription = value
            Else GLTable.fldGLDescription = value.Substring(0, 10)
            End If
            HasChanged = True
        End Set
    End Property

    Public Property Current As Boolean
        Get
            Return nz(GLTable.fldCurrent, False)
        End Get
        Set(ByVal value As Boolean)
            GLTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property

End Class

Public Class GLAccountManager
    Inherits List(Of GLAccount)
    Implements IDisposable, IManagerObject(Of GLAccount)

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        For Each c In (From x In db.valTblGLAccounts Select x)
            Dim GL As New GLAccount(c)
            Me.Add(GL)
        Next

    End Sub
    ''' <summary>
    ''' True loads only accounts whose fldCurrent is True. False loads every account, the same as
    ''' the parameterless constructor.
    ''' </summary>
    Public Sub New(Current As Boolean)

        If Current Then
            For Each c In (From x In db.valTblGLAccounts Where x.fldCurrent = True)
                Dim GL As New GLAccount(c)
                Me.Add(GL)
            Next
        Else
            For Each c In (From x In db.valTblGLAccounts Select x)
                Dim GL As New GLAccount(c)
                Me.Add(GL)
            Next
        End If

    End Sub

    Public Function AddNew() As GLAccount Implements IManagerObject(Of GLAccount).AddNew
        Dim gl = New GLAccount
        Me.Add(gl)
        Return gl
    End Function

    ''' <summary>
    ''' Each item's HasChanged is tested inside Save(gl), and SubmitChanges on the shared context
    ''' sends all pending changes together.
    ''' </summary>
    Public Sub Save() Implements IManagerObject(Of GLAccount).Save
        For Each gl In Me
            Save(gl)
        Next
    End Sub

    Public Sub Save(gl As GLAccount) Implements IManagerObject(Of GLAccount).Save
        If gl.HasChanged Then
            ' Only rows with no ID are queued for insert. Edits to loaded rows reach the database
            ' through the context's change tracking.
            If gl.GLID = 0 Then db.valTblGLAccounts.InsertOnSubmit(gl.GLTable)
            SubmitChanges(db)
        End If
    End Sub

    Public Sub Delete(gl As GLAccount) Implements IManagerObject(Of GLAccount).Delete
        ' An account that was never inserted is only removed from the list.
        If gl.GLID <> 0 Then
            db.valTblGLAccounts.DeleteOnSubmit(gl.GLTable)
            SubmitChanges(db)
        End If
        Me.Remove(gl)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases the data context and its database connection, and records that it ran.
        If Not Me.disposedValue Then
            ' The context is disposed only on an explicit Dispose call, not on the finalizer path.
            If disposing Then
                db.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
