''' <summary>
''' MissingInfoItems wraps one MissingInfoItem row, and MissingInfoItemsManager loads, adds, saves
''' and deletes those wrappers through its own data context. Property writes set HasChanged, and
''' ItemID 0 marks an unstored row. Save inserts or submits changed wrappers, and Delete touches the
''' database only for stored rows. MissingInfo wraps one ProjectMissingInfo row, linked to an item
''' by ItemID and to an employee by EmployeeID. It fits into ManagedDTO by exposing the row as
''' DataSource and its fldID as Identity, and it works out the item description and the employee
''' initials on each read instead of storing them.
''' </summary>
Public Class MissingInfoItems
    Private _HasChanged = False
    Public _MissingInfoItemsTable As MissingInfoItem
    Sub New()
        MissingInfoItemsTable = New MissingInfoItem()
        ' The new wrapper is marked changed at creation, so Save inserts the new row even with no
        ' later edits.
        Me.HasChanged = True
    End Sub
    Sub New(tbl As MissingInfoItem)
        MissingInfoItemsTable = tbl
    End Sub
    Public Property MissingInfoItemsTable As MissingInfoItem
        Get
            Return _MissingInfoItemsTable
        End Get
        Set(value As MissingInfoItem)
            _MissingInfoItemsTable = value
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
    Public Property ItemID() As Integer
        Get
            Return nz(_MissingInfoItemsTable.ItemID, 0)
        End Get
        Set(ByVal value As Integer)
            _MissingInfoItemsTable.ItemID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ItemDescription() As String
        Get
            Return nz(_MissingInfoItemsTable.ItemDescription, "")
        End Get
        Set(ByVal value As String)
            _MissingInfoItemsTable.ItemDescription = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property SortOrder() As Double
        Get
            Return nz(_MissingInfoItemsTable.SortOrder, 0)
        End Get
        Set(ByVal value As Double)
            _MissingInfoItemsTable.SortOrder = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property NumberSortOrder() As Double
        Get
            Return nz(_MissingInfoItemsTable.NumberSortOrder, 0)
        End Get
        Set(ByVal value As Double)
            _MissingInfoItemsTable.NumberSortOrder = value
            Me.HasChanged = True
        End Set
    End Property
End Class
''' <summary>
''' Unlike the other wrappers, this one derives from ManagedDTO and overrides its DataSource,
''' Identity and Dispose members.
''' </summary>
Public Class MissingInfo
    Inherits ManagedDTO

    Private _HasChanged = False
    Public _ProjectMissingInfoTable As ProjectMissingInfo

    Sub New()
        ProjectMissingInfoTable = New ProjectMissingInfo()
        ' A new record starts with HasChanged True, while a record built from a loaded row starts
        ' with it False.
        Me.HasChanged = True
    End Sub
    Sub New(tbl As ProjectMissingInfo)
        ProjectMissingInfoTable = tbl
    End Sub
    Public Property ProjectMissingInfoTable As ProjectMissingInfo
        Get
            Return _ProjectMissingInfoTable
        End Get
        Set(value As ProjectMissingInfo)
            _ProjectMissingInfoTable = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return nz(_ProjectMissingInfoTable.fldID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectMissingInfoTable.fldID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property Received() As Boolean
        Get
            Return nz(_ProjectMissingInfoTable.Received, False)
        End Get
        Set(ByVal value As Boolean)
            _ProjectMissingInfoTable.Received = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ProjectID() As Integer
        Get
            Return nz(_ProjectMissingInfoTable.ProjectID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectMissingInfoTable.ProjectID = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ReceivedDate() As Date?
        Get
            ' The value is returned without nz, so a missing received date stays Nothing instead
            ' of becoming a default date.
            Return _ProjectMissingInfoTable.ReceivedDate
        End Get
        Set(ByVal value As Date?)
            _ProjectMissingInfoTable.ReceivedDate = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property EmployeeID() As Integer
        Get
            Return nz(_ProjectMissingInfoTable.EmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectMissingInfoTable.EmployeeID = value
            Me.HasChanged = True
        End Set
    End Property
    Public ReadOnly Property EmployeeString As String
        Get
            ' The initials are recomputed from the current EmployeeID on every read, so they
            ' follow changes to EmployeeID without being stored.
            Return GetStaffInitials(EmployeeID)
        End Get
    End Property
    Public Property Description() As String
        Get
            Return nz(_ProjectMissingInfoTable.Description, "")
        End Get
        Set(ByVal value As String)
            _ProjectMissingInfoTable.Description = value
            Me.HasChanged = True
        End Set
    End Property
    Public Property ItemID() As Integer
        Get
            Return nz(_ProjectMissingInfoTable.ItemID, 0)
        End Get
        Set(ByVal value As Integer)
            _ProjectMissingInfoTable.ItemID = value
            Me.HasChanged = True
        End Set
    End Property
    Public ReadOnly Property ItemString As String
        Get
            ' The criteria is built from ItemID, so ItemID 7 gives the criteria "ItemID = 7". The
            ' result passes through nz with an empty-string fallback and is looked up again on
            ' each read.
            Return nz(DLookup("ItemDescription", "MissingInfoItems", "ItemID = " & ItemID), "")
        End Get
    End Property
    Public Property Issuer() As String
        Get
            Return nz(_ProjectMissingInfoTable.Issuer, "")
        End Get
        Set(ByVal value As String)
            _ProjectMissingInfoTable.Issuer = value
            Me.HasChanged = True
        End Set
    End Property


    ''' <summary>
    ''' The backing row is exposed as ManagedDTO's untyped DataSource. The setter converts the
    ''' assigned object to ProjectMissingInfo, so a value of another type fails at run time.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return ProjectMissingInfoTable
        End Get
        Set(value As Object)
            ProjectMissingInfoTable = value
        End Set
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' This only marks the instance as disposed, because the record holds no data context of
        ' its own to release.
        disposedValue = True
    End Sub

    Public Overrides ReadOnly Property Identity As Integer
        Get
            ' Identity follows fldID and is read through the same nz fallback of 0 as ID.
            Return Me.ID
        End Get
    End Property
End Class

Public Class MissingInfoItemsManager

    Inherits List(Of MissingInfoItems)
    Implements IManagerObject(Of MissingInfoItems)
    ''' <summary>
    ''' The field initializer runs before the constructor body, so the query has a context to run
    ''' against. Loaded entities stay tracked by this context for Save and Delete.
    ''' </summary>
    Dim db As New PelriNorDataContext(GetSQLConnectionString)

    Sub New()
        Dim qry =
        From x In db.MissingInfoItems
        Order By x.SortOrder, x.ItemDescription
        For Each itm In qry
            ' Each loaded row is wrapped with HasChanged False, so it is written back only after a
            ' property write.
            Dim proj As New MissingInfoItems(itm)
            Me.Add(proj)
        Next
    End Sub

    Public Function AddNew() As MissingInfoItems Implements IManagerObject(Of MissingInfoItems).AddNew
        Dim itm As New MissingInfoItems
        Me.Add(itm)
        Return itm
    End Function
    Public Sub Save() Implements IManagerObject(Of MissingInfoItems).Save
        Dim itm As MissingInfoItems
        ' Each wrapper is saved in turn, and each changed one triggers its own submit.
        For Each itm In Me
            Me.Save(itm)
        Next
    End Sub
    Public Sub Save(itm As MissingInfoItems) Implements IManagerObject(Of MissingInfoItems).Save
        If itm.HasChanged Then
            ' ItemID 0 marks a wrapper that is not yet stored, such as one from AddNew, so its row
            ' is queued for insert. Rows that already have an ID are tracked and only need the
            ' submit.
            If itm.ItemID = 0 Then

                db.MissingInfoItems.InsertOnSubmit(itm.MissingInfoItemsTable)
            End If
            SubmitChanges(db)
        End If
    End Sub
    Public Sub Delete(itm As MissingInfoItems) Implements IManagerObject(Of MissingInfoItems).Delete
        ' An unstored wrapper with ItemID 0 is only removed from the list, because the database is
        ' touched only for stored rows.
        If itm.ItemID <> 0 Then
            db.MissingInfoItems.DeleteOnSubmit(itm.MissingInfoItemsTable)
            SubmitChanges(db)
        End If
        Me.Remove(itm)
    End Sub

End Class
