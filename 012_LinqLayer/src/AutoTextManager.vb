''' <summary>
''' One auto-text entry (an AutoTextDefinitions row): typing Key expands to Value. Global entries
''' (EmployeeID 0) serve every employee.
''' </summary>
Public Class AutoTextEntry
    ''' <summary>
    ''' Where an entry can be used; the built-in defaults are all General.
    ''' </summary>
    Public Enum AutoTextType
        General = 0
    End Enum

    Public Property AutoTextTable As AutoTextDefinition
    Public Property HasChanged As Boolean

    Public Sub New()
        AutoTextTable = New AutoTextDefinition
        HasChanged = True
    End Sub
    Public Sub New(ByVal tbl As AutoTextDefinition)
        AutoTextTable = tbl
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return AutoTextTable.ID
        End Get
    End Property
    Public Property Key As String
        Get
            Return nz(AutoTextTable.Key, "")
        End Get
        Set(ByVal value As String)
            AutoTextTable.Key = value
            HasChanged = True
        End Set
    End Property
    Public Property Value As String
        Get
            Return nz(AutoTextTable.Value, "")
        End Get
        Set(ByVal value As String)
            AutoTextTable.Value = value
            HasChanged = True
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(AutoTextTable.Description, "")
        End Get
        Set(ByVal value As String)
            AutoTextTable.Description = value
            HasChanged = True
        End Set
    End Property
    Public Property TypeID As AutoTextType
        Get
            Return CType(nz(AutoTextTable.TypeID, 0), AutoTextType)
        End Get
        Set(ByVal value As AutoTextType)
            AutoTextTable.TypeID = value
            HasChanged = True
        End Set
    End Property
    Public Property EmployeeID As Integer
        Get
            Return nz(AutoTextTable.EmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            AutoTextTable.EmployeeID = value
            HasChanged = True
        End Set
    End Property
    Public Property IsGlobal As Boolean
        Get
            Return nz(AutoTextTable.IsGlobal, False)
        End Get
        Set(ByVal value As Boolean)
            AutoTextTable.IsGlobal = value
            HasChanged = True
        End Set
    End Property
    Public Property Enabled As Boolean
        Get
            Return nz(AutoTextTable.Enabled, False)
        End Get
        Set(ByVal value As Boolean)
            AutoTextTable.Enabled = value
            HasChanged = True
        End Set
    End Property
End Class

''' <summary>
''' Every auto-text entry.
''' </summary>
Public Class AutoTextManager
    Inherits List(Of AutoTextEntry)
    Implements IDisposable

    Dim db As New PelriNorDataContext(GetSQLConnectionString(120))

    Public Sub New()
        For Each row In db.AutoTextDefinitions
            Add(New AutoTextEntry(row))
        Next
    End Sub

    Public Function AddNew() As AutoTextEntry
        Dim ent As New AutoTextEntry
        Add(ent)
        Return ent
    End Function

    ''' <summary>
    ''' New entries are inserted and all changes go out in one submit.
    ''' </summary>
    Public Sub Save()
        For Each ent In Me
            If ent.HasChanged AndAlso ent.ID = 0 Then db.AutoTextDefinitions.InsertOnSubmit(ent.AutoTextTable)
        Next
        SubmitChanges(db)
        ForEach(Sub(e) e.HasChanged = False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
        db.Dispose()
    End Sub
End Class
