''' <summary>
''' Wraps one valtblContactCustom5 row as a pick-list entry for the contact Custom5 field, and
''' Custom5Manager keeps a list of these entries over its data context db. The manager loads rows
''' ordered by description, either all of them or only current ones. It then adds an entry for each
''' distinct non-empty Custom5 value found on contacts that has no matching row, and saves them.
''' Save inserts entries flagged IsNew, submits, and raises Added or Modified, so IsNew must stay
''' true until Save has inserted and reported the entry.
''' </summary>
Public Class Custom5
    Inherits ManagedDTO

    Private _Custom5Table As valtblContactCustom5
    ''' <summary>
    ''' True only for entries built by the parameterless constructor; Save reads it to choose an
    ''' insert plus RaiseAdded over RaiseModified.
    ''' </summary>
    Public Property IsNew As Boolean
    Public Sub New()
        Custom5Table = New valtblContactCustom5
        IsNew = True
    End Sub
    Public Sub New(ByVal C As valtblContactCustom5)
        Custom5Table = C
        IsNew = False
    End Sub

    Public Overrides Property DataSource() As Object
        Get
            Return Custom5Table
        End Get
        Set(ByVal value As Object)
            Custom5Table = value
        End Set
    End Property

    Public Property Custom5Table() As valtblContactCustom5
        Get
            Return _Custom5Table
        End Get
        Set
            _Custom5Table = Value
        End Set
    End Property


    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return CustomID
        End Get
    End Property

    Public Property CustomID() As Integer
        Get
            ' A row without an id yet yields 0, which Delete takes to mean the row was never
            ' stored.
            Return (nz(Custom5Table.fldCustomID, 0))
        End Get
        Set(ByVal value As Integer)
            Custom5Table.fldCustomID = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return nz(Custom5Table.fldCustomDescription, "")
        End Get
        Set(ByVal value As String)
            Custom5Table.fldCustomDescription = value
            ' Only description edits raise the change severity; id and Current edits leave it
            ' unchanged.
            ChangeSeverity = SeverityLevel.Moderate
        End Set
    End Property
    Public Property Current As Boolean
        Get
            ' A null fldCurrent reads as False.
            Return CBool(nz(Custom5Table.fldCurrent, False))
        End Get
        Set(value As Boolean)
            Custom5Table.fldCurrent = value
        End Set
    End Property

    Public ReadOnly Property IsInUse As Boolean
        Get
            ' Usage is matched on the description text, not the id: a contact counts when its
            ' fldCustom5 equals this entry's Description.
            Dim search As String = Description
            Dim inUse As Boolean = False
            ' A separate short-lived context runs the query, so the manager's context and its
            ' pending changes are left alone.
            Using ctx As New PelriNorDataContext(GetSQLConnectionString(120))
                inUse = (From x As tblContact In ctx.tblContacts
                         Where x.fldCustom5 = search).Count > 0
            End Using
            Return inUse
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _Custom5Table IsNot Nothing Then
                    _Custom5Table = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
End Class

Public Class Custom5Manager
    Inherits IRefreshableList(Of Custom5)

    Sub New()
        ' When the lookup yields no id, read as -1, the identity seed is reset to 1 before the
        ' list is loaded.
        If nz(DLookup("fldCustomID", "valtblContactCustom5", ""), -1) = -1 Then
            RunSQL("DBCC CHECKIDENT ('valtblContactCustom5', RESEED , 1)")
        End If
        Refresh(False)
    End Sub

    Sub New(Current As Boolean)
        If nz(DLookup("fldCustomID", "valtblContactCustom5", ""), -1) = -1 Then
            RunSQL("DBCC CHECKIDENT ('valtblContactCustom5', RESEED , 1)")
        End If
        Refresh(Current)
    End Sub

    Public Overrides Function AddNew() As Custom5
        Dim C As New Custom5
        Me.Add(C)
        Return C
    End Function

    Public Overrides Sub Save()
        For Each C As Custom5 In Me
            Me.Save(C)
        Next
    End Sub

    Public Overrides Sub Save(ByVal C As Custom5)
        ' The insert must be queued before SubmitChanges, and IsNew is cleared only after the
        ' event so the right one is raised.
        If C.IsNew Then
            db.valtblContactCustom5s.InsertOnSubmit(C.Custom5Table)
        End If
        SubmitChanges(db)
        If C.IsNew Then
            RaiseAdded(C)
        Else
            RaiseModified(C)
        End If

        C.IsNew = False
    End Sub

    Public Overrides Sub Delete(C As Custom5)
        ' An id of 0 means the row was never written, so the entry is only removed from the list.
        If C.CustomID <> 0 Then
            db.valtblContactCustom5s.DeleteOnSubmit(C.Custom5Table)
            SubmitChanges(db)
            RaiseDeleted(C)
        End If
        Remove(C)
    End Sub

    Public Overloads Sub Refresh(ByVal Current As Boolean, Optional ByVal Reload As Boolean = False)
        SuspendNotifications = True
        Clear()
        ' KeepChanges re-reads the table but keeps values edited locally and not yet submitted.
        If Reload = True Then
            db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valtblContactCustom5s)
        End If
        For Each C As valtblContactCustom5 In (From x As valtblContactCustom5 In db.valtblContactCustom5s Order By x.fldCustomDescription)
            ' With Current False every row passes; with Current True only rows whose fldCurrent is
            ' True pass, and a null fldCurrent compares as Nothing and is skipped.
            If (Not Current) Or (C.fldCurrent = Current) Then
                Dim c5 As Custom5 = New Custom5(C)
                Add(c5)
            End If
        Next
        Dim found = 0
        Dim item As Custom5
        Dim save As Boolean = False
        For Each custom In GetAllCustomFields()
            ' Existence is checked against the database table, not the list, so a value whose row
            ' was filtered out as not current is not added again.
            found = (From x As valtblContactCustom5 In db.valtblContactCustom5s
                     Where x.fldCustomDescription = custom).Count
            If found = 0 Then 'insert new custom field into pick list
                item = New Custom5
                item.Description = custom
                item.Current = True
                Me.Add(item)
                save = True
            End If
        Next
        If save Then
            ' Save walks the whole list, so loaded rows are submitted too and raise Modified,
            ' while the added entries raise Added.
            Me.Save()
        End If
        SuspendNotifications = False
        RaiseListRefreshed(Me.GetType)
    End Sub

    Private Function GetAllCustomFields() As List(Of String)
        Return (From c As tblContact In db.tblContacts
                                    Where c.fldCustom5 <> ""
                                    Select c.fldCustom5).Distinct.ToList
    End Function

    Public Overrides Sub RefreshItem(itemID As Integer)
        ' If the list lookup finds nothing, the row is fetched by id and added; otherwise the
        ' existing entry is re-read.
        Dim x = Me.FirstOrDefault(itemID)
        If x Is Nothing Then
            Dim T = (From r In db.valtblContactCustom5s
                     Where r.fldCustomID = itemID).FirstOrDefault
            If T IsNot Nothing Then
                MyBase.Add(New Custom5(T))
            End If
        Else
            RefreshItem(x)
        End If
    End Sub

    Public Overrides Sub RefreshItem(itm As Custom5)
        ' OverwriteCurrentValues discards unsaved local edits to this row in favour of the
        ' database values.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.Custom5Table)
    End Sub
End Class
