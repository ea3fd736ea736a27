''' <summary>
''' Loads portal payment conflict rows from one LINQ to SQL data context into a list of
''' PortalPaymentConflicts wrappers, either all rows or those whose fldPortalPaymentID matches a
''' given ID. It writes inserts, edits and deletions back through that same context. Each wrapper
''' pairs its table entity with a HasChanged flag, and Save submits only flagged wrappers, inserting
''' those whose ID is 0.
''' </summary>
Public Class PortalPaymentConflictsManager
    Inherits List(Of PortalPaymentConflicts)
    Implements IDisposable
    Implements IManagerObject(Of PortalPaymentConflicts)

    ''' <summary>
    ''' One context serves every load and save, so entities read in the constructors stay tracked
    ''' and a later SubmitChanges writes their edits.
    ''' </summary>
    Private db As New PelriNorDataContext(GetSQLConnectionString(120))
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New()

        ' Wrappers built from stored rows start with HasChanged True, so the first Save submits
        ' once for every loaded item.
        For Each tblPPC As tblPortalPaymentConflicts In db.tblPortalPaymentConflicts.Select(Function(x) x)
            Me.Add(New PortalPaymentConflicts(tblPPC))
        Next

    End Sub

    Public Sub New(ByVal PortalID As Integer)

        For Each tblPPC As tblPortalPaymentConflicts In (From x In db.tblPortalPaymentConflicts Where x.fldPortalPaymentID = PortalID)
            Me.Add(New PortalPaymentConflicts(tblPPC))
        Next

    End Sub

    Public Function AddNew() As PortalPaymentConflicts Implements IManagerObject(Of PortalPaymentConflicts).AddNew
        Dim ret As New PortalPaymentConflicts
        MyBase.Add(ret)

        Return ret
    End Function

    Public Sub Save() Implements IManagerObject(Of PortalPaymentConflicts).Save
        'Loop over all the objexs and pass them int the save proc
        For Each ppc In Me
            If ppc.HasChanged Then Save(ppc)
        Next

    End Sub

    Public Sub Save(ByVal c As PortalPaymentConflicts) Implements IManagerObject(Of PortalPaymentConflicts).Save
        'A new item is inserted, an existing one is updated
        If c.HasChanged Then
            ' ID 0 marks a wrapper never stored. Rows loaded through this context are already
            ' tracked and only need the submit.
            If c.PortalPaymentConflictID = 0 Then
                db.tblPortalPaymentConflicts.InsertOnSubmit(c.PortalPaymentConflictsTable)
            End If
            ' SubmitChanges writes every pending change in the context, not only those of c.
            SubmitChanges(db)

            ' The flag is cleared only after the submit returns, so a failed submit leaves c
            ' flagged for the next Save.
            c.HasChanged = False
        End If

    End Sub

    Public Sub Delete(ByVal c As PortalPaymentConflicts) Implements IManagerObject(Of PortalPaymentConflicts).Delete
        'Remove from the datadase
        If c.PortalPaymentConflictID <> 0 Then
            ' Only stored wrappers reach the database. An unsaved one is just dropped from the
            ' list below.
            db.tblPortalPaymentConflicts.DeleteOnSubmit(c.PortalPaymentConflictsTable)
            SubmitChanges(db)
        End If
        'Remove it from the list
        MyBase.Remove(c)

    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' After disposal db is Nothing, so a later Save or Delete on this manager fails.
                db.Dispose()
                db = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

Public Class PortalPaymentConflicts

    Private _HasChanged As Boolean = False
    Public Property PortalPaymentConflictsTable As tblPortalPaymentConflicts

    Public Sub New()
        PortalPaymentConflictsTable = New tblPortalPaymentConflicts
        Me.HasChanged = True
    End Sub

    Public Sub New(ByVal portalPaymentConflicts As tblPortalPaymentConflicts)
        PortalPaymentConflictsTable = portalPaymentConflicts
        Me.HasChanged = True
    End Sub

    ''' <summary>
    ''' The property setters below never set this flag, so after a save Save skips further edits
    ''' unless the caller sets HasChanged again.
    ''' </summary>
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(ByVal value As Boolean)
            _HasChanged = value
        End Set
    End Property

    ''' <summary>
    ''' The manager reads 0 as not yet inserted.
    ''' </summary>
    Public Property PortalPaymentConflictID As Integer
        Get
            Return nz(PortalPaymentConflictsTable.fldPortalPaymentConflictID, 0)
        End Get
        Set(ByVal Value As Integer)
            PortalPaymentConflictsTable.fldPortalPaymentConflictID = Value
        End Set
    End Property

    Public Property PortalPaymentID As Integer
        Get
            Return nz(PortalPaymentConflictsTable.fldPortalPaymentID, 0)
        End Get
        Set(ByVal Value As Integer)
            PortalPaymentConflictsTable.fldPortalPaymentID = Value
        End Set
    End Property


End Class
