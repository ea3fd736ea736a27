''' <summary>
''' MissingInfoIssuers wraps one MissingInfoIssuer row, exposes its columns as typed properties and
''' sets HasChanged on every property write. MissingInfoIssuersManager loads rows from its own data
''' context into a list of wrappers sorted by SortOrder and then IssuerName, optionally filtered on
''' DefaultIssuer. AddNew, Save and Delete all work against that same context. A wrapper with
''' IssuerID 0 counts as not yet stored, so Save queues it for insert and Delete only drops it from
''' the list. Loaded wrappers hold entities tracked by that context, so their edits reach the
''' database through that manager's Save.
''' </summary>
Public Class MissingInfoIssuers
    Private _HasChanged = False
    Public _MissingInfoIssuersTable As MissingInfoIssuer
    Sub New()
        MissingInfoIssuersTable = New MissingInfoIssuer()
        ' A new wrapper starts as changed, so Save inserts it even if no property is set
        ' afterwards.
        Me.HasChanged = True
    End Sub
    Sub New(tbl As MissingInfoIssuer)
        ' Wrapping a loaded row leaves HasChanged False, so only later property writes mark the
        ' wrapper for saving.
        MissingInfoIssuersTable = tbl
    End Sub
    Public Property MissingInfoIssuersTable As MissingInfoIssuer
        Get
            Return _MissingInfoIssuersTable
        End Get
        Set(value As MissingInfoIssuer)
            _MissingInfoIssuersTable = value
        End Set
    End Property
    Public Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
        Set(value As Boolean)
            _HasChanged = value
        End Set
    End Property
    Public Property IssuerID() As Integer
        Get
            Return nz(_MissingInfoIssuersTable.IssuerID, 0)
        End Get
        Set(ByVal value As Integer)
            _MissingInfoIssuersTable.IssuerID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property IssuerName() As String
        Get
            Return nz(_MissingInfoIssuersTable.IssuerName, "")
        End Get
        Set(ByVal value As String)
            _MissingInfoIssuersTable.IssuerName = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property DefaultIssuer() As Boolean
        Get
            Return nz(_MissingInfoIssuersTable.DefaultIssuer, False)
        End Get
        Set(ByVal value As Boolean)
            _MissingInfoIssuersTable.DefaultIssuer = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property SortOrder() As Double
        Get
            Return nz(_MissingInfoIssuersTable.SortOrder, 0)
        End Get
        Set(ByVal value As Double)
            _MissingInfoIssuersTable.SortOrder = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property NumberSortOrder() As Double
        Get
            Return nz(_MissingInfoIssuersTable.NumberSortOrder, 0)
        End Get
        Set(ByVal value As Double)
            _MissingInfoIssuersTable.NumberSortOrder = value
            Me.HasChanged = True
        End Set
    End Property
End Class
Public Class MissingInfoIssuersManager
    Inherits List(Of MissingInfoIssuers)
    Implements IManagerObject(Of MissingInfoIssuers)


    Dim db As New PelriNorDataContext(GetSQLConnectionString)

    Sub New()
        Dim qry =
        From x In db.MissingInfoIssuers
        Order By x.SortOrder, x.IssuerName
        For Each itm In qry
            Me.Add(New MissingInfoIssuers(itm))
        Next
    End Sub
    ''' <summary>
    ''' For example, New(True) returns only issuers whose DefaultIssuer column is True, in the same
    ''' sort order as the parameterless constructor.
    ''' </summary>
    Sub New(defaultIssuer As Boolean)
        Dim qry = From x In db.MissingInfoIssuers
                  Where x.DefaultIssuer = defaultIssuer
                  Order By x.SortOrder, x.IssuerName
        For Each itm In qry

            Me.Add(New MissingInfoIssuers(itm))
        Next
    End Sub
    Public Function AddNew() As MissingInfoIssuers Implements IManagerObject(Of MissingInfoIssuers).AddNew
        Dim itm As New MissingInfoIssuers
        Me.Add(itm)
        Return itm
    End Function
    Public Sub Save() Implements IManagerObject(Of MissingInfoIssuers).Save
        Dim itm As MissingInfoIssuers
        ' Each wrapper is saved in turn, so each changed wrapper triggers its own submit.
        For Each itm In Me
            Me.Save(itm)
        Next
    End Sub
    Public Sub Save(itm As MissingInfoIssuers) Implements IManagerObject(Of MissingInfoIssuers).Save
        If itm.HasChanged Then
            ' IssuerID 0 means the row has not been stored yet, as with wrappers made by AddNew.
            ' Rows that already have an ID are tracked by the context and only need the submit.
            If itm.IssuerID = 0 Then

                db.MissingInfoIssuers.InsertOnSubmit(itm.MissingInfoIssuersTable)
            End If
            SubmitChanges(db)
        End If
    End Sub
    Public Sub Delete(itm As MissingInfoIssuers) Implements IManagerObject(Of MissingInfoIssuers).Delete
        ' A wrapper with IssuerID 0 was never inserted, so it is only removed from the list and
        ' the database is not touched.
        If itm.IssuerID <> 0 Then
            db.MissingInfoIssuers.DeleteOnSubmit(itm.MissingInfoIssuersTable)
            SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub
End Class
