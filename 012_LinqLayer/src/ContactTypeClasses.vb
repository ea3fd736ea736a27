''' <summary>
''' Wraps lookup rows (titles, contact types, countries) in ManagedDTO objects and fills manager
''' lists from the base class's shared db context. Each DTO keeps its row and reads and writes it
''' through typed properties, using nz fallbacks for null columns. Titles are editable: their
''' setters flag HasChanged, and ContactTitleManager.Save inserts or updates and then raises Added
''' or Modified. Contact types are read-only, because their edit members carry error-level Obsolete
''' attributes. Both managers' LoadQuery compile a caller's expression against db and merge the
''' results by ID, so a row already in the list is returned as the existing object.
''' </summary>
Public Class ContactTitle
    Inherits LinqLayer.ManagedDTO
#Region "Constructors & Initializers"
    ''' <summary>
    ''' The row itself is the backing store, so property writes change the entity the data context
    ''' tracks, and SubmitChanges persists them.
    ''' </summary>
    Public _valTblTitleTable As valTblTitle
    ''' <summary>
    ''' Starts from an empty row whose TitleID is 0, which Save treats as an insert. HasChanged is
    ''' set so that Save() does not skip it.
    ''' </summary>
    Public Sub New()
        Me.New(New valTblTitle)
        HasChanged = True
    End Sub
    ''' <summary>
    ''' Loaded rows are not flagged as changed, so Save() ignores them until a setter runs.
    ''' </summary>
    Public Sub New(ByVal tbl As valTblTitle)
        Me.TitleTable = tbl
    End Sub
#End Region
#Region "Properties"
    Public Overrides Property DataSource As Object
        Get
            Return TitleTable
        End Get
        Set(value As Object)
            ' DirectCast throws InvalidCastException for anything other than a valTblTitle.
            TitleTable = DirectCast(value, valTblTitle)
        End Set
    End Property
    Public Property TitleTable As valTblTitle
        Get
            Return _valTblTitleTable
        End Get
        Set(value As valTblTitle)
            _valTblTitleTable = value
        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return TitleID
        End Get
    End Property
    Public Property TitleID As Integer
        Get
            Return nz(_valTblTitleTable.fldTitleID, 0)
        End Get
        Set(value As Integer)
            _valTblTitleTable.fldTitleID = value
            ' Flags a change on every assignment, even when the value is the same, unlike Country,
            ' which compares first.
            HasChanged = True
        End Set
    End Property
    Public Property Title As String
        Get
            Return nz(_valTblTitleTable.fldTitle, "")
        End Get
        Set(value As String)
            _valTblTitleTable.fldTitle = value
            HasChanged = True
        End Set
    End Property
    Public Property Current As Boolean
        Get
            Return nz(_valTblTitleTable.fldCurrent, False)
        End Get
        Set(value As Boolean)
            _valTblTitleTable.fldCurrent = value
            HasChanged = True
        End Set
    End Property
    Public ReadOnly Property HasData As Boolean
        Get
            Return False
        End Get
    End Property
#End Region
#Region "Methods"

    ''' <summary>
    ''' Only drops the reference to the row. disposedValue is set even when disposing is False, so
    ''' later calls do nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me._valTblTitleTable IsNot Nothing Then
                    Me._valTblTitleTable = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
End Class

Public Class ContactTitleManager
    Inherits IRefreshableList(Of ContactTitle)
#Region "Constructors & Initializers"
    ''' <summary>
    ''' With LoadAll, every title is loaded in order of title text. Any other load type leaves the
    ''' list empty.
    ''' </summary>
    Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        MyBase.New
        If loadType = Load_Type.LoadAll Then
            Dim Query = From x In db.valTblTitles Order By x.fldTitle
            For Each r In Query
                Add(New ContactTitle(r))
            Next
        End If
    End Sub
    Sub New(ByVal Current As Boolean)
        MyBase.New
        ' True keeps only rows with fldCurrent = True. False loads everything, the same as the
        ' default constructor.
        If Current = True Then
            Dim Query = From x In db.valTblTitles Order By x.fldTitle Where x.fldCurrent = True
            For Each r In Query
                Me.Add(New ContactTitle(r))
            Next
        Else
            Dim Query = From x In db.valTblTitles Order By x.fldTitle
            For Each r In Query
                Me.Add(New ContactTitle(r))
            Next
        End If
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' The new item has TitleID 0 and HasChanged True, so the next Save inserts it.
    ''' </summary>
    Overrides Function AddNew() As ContactTitle
        Dim ret As New ContactTitle
        Me.Add(ret)
        Return ret
    End Function
    Public Overrides Sub Save()
        For Each itm In Me
            If itm.HasChanged = True Then
                Me.Save(itm)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A TitleID of 0 marks an unsaved item, and only such items are queued with InsertOnSubmit.
    ''' Edits to loaded rows rely on the context's change tracking and go out through SubmitChanges.
    ''' Example: AddNew, set Title, then Save: the ID is 0, so the row is inserted and RaiseAdded
    ''' fires. HasChanged is cleared only after the submit.
    ''' </summary>
    Public Overrides Sub Save(ct As ContactTitle)
        If ct.HasChanged = True Then
            Dim IsNew As Boolean = If(ct.TitleID = 0, True, False)
            If IsNew = True Then
                db.valTblTitles.InsertOnSubmit(ct.TitleTable)
            End If
            SubmitChanges(db)
            If IsNew = True Then
                RaiseAdded(ct)
            Else
                RaiseModified(ct)
            End If
            ct.HasChanged = False
        End If
    End Sub
    Public Overrides Sub Delete(ct As ContactTitle)
        ' An item never saved (ID 0) is only removed from the list. A saved one raises Deleted
        ' before its row is submitted for deletion.
        If ct.TitleID > 0 Then
            RaiseDeleted(ct)
            db.valTblTitles.DeleteOnSubmit(ct.TitleTable)
            SubmitChanges(db)
        End If
        Me.Remove(ct)
    End Sub
    ''' <summary>
    ''' An ID not in the list is fetched from the database and added if the row exists. Otherwise
    ''' the existing item is refreshed in place.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim r = db.valTblTitles.FirstOrDefault(Function(x) x.fldTitleID = itemID)
            If r IsNot Nothing Then
                Me.Add(New ContactTitle(r))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub
    Public Overrides Sub RefreshItem(itm As ContactTitle)
        Dim id As Integer = itm.TitleID
        ' A saved item whose row no longer exists is dropped from the list. Otherwise its row is
        ' overwritten with database values, discarding unsaved edits.
        If id > 0 AndAlso Not db.valTblTitles.Any(Function(x) x.fldTitleID = id) Then
            Me.Remove(itm)
        Else
            db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.TitleTable)
        End If
    End Sub
    ''' <summary>
    ''' Returns the items matching the query. Rows new to this list are wrapped and added to it, and
    ''' known IDs return the existing instance. Example: the list holds ID 3 and the query yields 3
    ''' and 7. Item 7 is added, and the result holds the existing 3 and the new 7.
    ''' </summary>
    Public Overloads Function LoadQuery(ByVal query As Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of valTblTitle))), _
                                         Optional applyAfterCompilation As Func(Of IQueryable(Of valTblTitle), IQueryable(Of valTblTitle)) = Nothing, _
                                         Optional options As Data.Linq.DataLoadOptions = Nothing) As IList(Of ContactTitle)

        Dim Ret As New List(Of ContactTitle)
        If applyAfterCompilation Is Nothing Then
            ' The identity function makes the post-compilation step optional.
            applyAfterCompilation = Function(x) x
        End If
        ' LINQ to SQL refuses LoadOptions changes once the context has run a query. That exception
        ' is handled here, and loading goes on with the current options.
        Try
            If db.DeferredLoadingEnabled = True Then
                db.DeferredLoadingEnabled = False
            End If
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        ' The expression is compiled again on every call. The applyAfterCompilation step then runs
        ' over the compiled query's result before rows are materialised into the list.
        Dim compiled = System.Data.Linq.CompiledQuery.Compile(query)
        For Each itm In applyAfterCompilation.Invoke(compiled.Invoke(db))
            If ContainsKey(itm.fldTitleID) = False Then
                Dim tmp As New ContactTitle(itm)
                Me.Add(tmp)
                Ret.Add(tmp)
            Else
                Ret.Add(FirstOrDefault(itm.fldTitleID))
            End If
        Next
        Return Ret
    End Function
#End Region
End Class
''' <summary>
''' Holds a contact type row. Its setters do not flag HasChanged, matching a manager that never
''' saves.
''' </summary>
Public Class ContactType
    Inherits ManagedDTO
    Private _TypeTable As valTblContactType
    Public Sub New(ByVal type As LinqLayer.valTblContactType)
        _TypeTable = type
    End Sub
    Public Overrides Property DataSource As Object
        Get
            Return TypeTable
        End Get
        Set(value As Object)
            TypeTable = DirectCast(value, valTblContactType)
        End Set
    End Property
    Public Property TypeTable As LinqLayer.valTblContactType
        Get
            Return _TypeTable
        End Get
        Set(value As LinqLayer.valTblContactType)
            _TypeTable = value
        End Set
    End Property
    Public Overrides Readonly Property Identity As Integer
        Get
            Return ContactTypeID
        End Get
    End Property
    Public Property ContactTypeID As Integer
        Get
            Return nz(TypeTable.fldContactTypeID, 0)
        End Get
        Set(value As Integer)
            TypeTable.fldContactTypeID = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return nz(TypeTable.fldContactType, "")
        End Get
        Set(value As String)
            TypeTable.fldContactType = value
        End Set
    End Property
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.TypeTable = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
End Class
Public Class ContactTypeManager
    Inherits IRefreshableList(Of ContactType)
    ''' <summary>
    ''' LoadAll fills the list through Refresh. Otherwise the list starts empty.
    ''' </summary>
    Sub New(Optional ByVal loadType As Load_Type = Load_Type.LoadAll)
        If loadType = Load_Type.LoadAll Then
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Loads only the type with this ID, which gives zero or one items, then raises ListRefreshed
    ''' as Refresh does.
    ''' </summary>
    Sub New(ByVal contactTypeID As Integer)
        Me.Clear()
        Dim Query = From x In db.valTblContactTypes Where x.fldContactTypeID = contactTypeID
        For Each r In Query
            Dim tmp As New ContactType(r)
            Me.Add(tmp)
        Next
        MyBase.RaiseListRefreshed(Me.GetType)
    End Sub
    ''' <summary>
    ''' With Reload True, the context first pulls database values into its cached entities using
    ''' KeepChanges, which keeps members changed locally. The list is then rebuilt from scratch.
    ''' </summary>
    Public Sub Refresh(Optional ByVal Reload As Boolean = False)
        Me.Clear()
        If Reload = True Then
            db.Refresh(Data.Linq.RefreshMode.KeepChanges, db.valTblContactTypes)
        End If
        Dim Query = From x In db.valTblContactTypes
        For Each r In Query
            Dim tmp As New ContactType(r)
            Me.Add(tmp)
        Next
        RaiseListRefreshed(Me.GetType)
    End Sub
    Public Overloads Function LoadQuery(ByVal query As Expressions.Expression(Of Func(Of PelriNorDataContext, IQueryable(Of valTblContactType))), _
                                        Optional applyAfterCompilation As Func(Of IQueryable(Of valTblContactType), IQueryable(Of valTblContactType)) = Nothing, _
                                        Optional options As Data.Linq.DataLoadOptions = Nothing) As IList(Of ContactType)
        Dim Ret As New List(Of ContactType)
        If applyAfterCompilation Is Nothing Then
            applyAfterCompilation = Function(x) x
        End If
        Try
            If db.DeferredLoadingEnabled = True Then
                db.DeferredLoadingEnabled = False
            End If
            If options IsNot Nothing Then
                db.LoadOptions = options
            End If
        Catch ex As Exception
            HandleExceptionXML(ex)
        End Try
        Dim compiled = System.Data.Linq.CompiledQuery.Compile(query)
        For Each itm In applyAfterCompilation.Invoke(compiled.Invoke(db))
            If ContainsKey(itm.fldContactTypeID) = False Then
                Dim tmp As New ContactType(itm)
                Me.Add(tmp)
                Ret.Add(tmp)
            Else
                Ret.Add(FirstOrDefault(itm.fldContactTypeID))
            End If
        Next
        Return Ret
    End Function
    ''' <summary>
    ''' The error-level Obsolete attribute makes any call to these edit members a compile error, so
    ''' contact types can only be read through this manager.
    ''' </summary>
    <Obsolete("These objects do not support add/edit/delete operations", True)> _
    Public Overloads Overrides Function AddNew() As ContactType

    End Function
    <Obsolete("These objects do not support add/edit/delete operations", True)> _
    Public Overloads Overrides Sub Delete(ByVal itm As ContactType)

    End Sub
    <Obsolete("These objects do not support add/edit/delete operations", True)> _
    Public Overloads Overrides Sub Save()

    End Sub
    <Obsolete("These objects do not support add/edit/delete operations", True)> _
    Public Overloads Overrides Sub Save(itm As ContactType)

    End Sub
    ''' <summary>
    ''' Adds the type from the database when it is not yet listed. Otherwise it reloads the listed
    ''' one.
    ''' </summary>
    Public Overrides Sub RefreshItem(ByVal itemID As Integer)
        Dim itm = FirstOrDefault(itemID)
        If itm Is Nothing Then
            Dim r = db.valTblContactTypes.FirstOrDefault(Function(x) x.fldContactTypeID = itemID)
            If r IsNot Nothing Then
                Me.Add(New ContactType(r))
            End If
        Else
            RefreshItem(itm)
        End If
    End Sub
    ''' <summary>
    ''' Unlike titles, this does not check whether the row still exists before refreshing it.
    ''' </summary>
    Public Overrides Sub RefreshItem(itm As ContactType)
        db.Refresh(Data.Linq.RefreshMode.OverwriteCurrentValues, itm.TypeTable)
    End Sub
End Class
Public Class Country
    Inherits ManagedDTO
#Region "Constructors & Initializers"
    Private _CountryTable As valTblCountry
    ''' <summary>
    ''' Only the parameterless constructor sets this, so a Country wrapping a loaded row reports
    ''' IsNew False.
    ''' </summary>
    Private _isNew As Boolean = False
    Public Sub New()
        Me.New(New valTblCountry)
        _isNew = True
    End Sub
    Public Sub New(ByVal ct As valTblCountry)
        Me.CountryTable = ct
    End Sub
#End Region
#Region " Properties "
    Public ReadOnly Property IsNew As Boolean
        Get
            Return _isNew
        End Get
    End Property
    Public Overrides Property DataSource As Object
        Get
            Return CountryTable
        End Get
        Set(Value As Object)
            CountryTable = DirectCast(Value, valTblCountry)
        End Set
    End Property
    Public Property CountryTable As valTblCountry
        Get
            Return _CountryTable
        End Get
        Set(Value As valTblCountry)
            _CountryTable = Value
        End Set
    End Property
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return CountryID
        End Get
    End Property
    ''' <summary>
    ''' The setter discards the value, so the key cannot be changed through this object.
    ''' </summary>
    Public Property CountryID As Integer
        Get
            Return nz(CountryTable.fldCountryID, 0)
        End Get
        Set(Value As Integer)
            'Don't allow updates to primary key
        End Set
    End Property
    Public Property SortOrder As Nullable(Of Double)
        Get
            Return CountryTable.SortOrder
        End Get
        Set(value As Nullable(Of Double))
            ' Writes only when the value really differs, with null compared explicitly. Stored
            ' Nothing and new 2.0 differ in HasValue and update. Stored 2.0 and new 2.0 change
            ' nothing. Because the first test fails only when both HasValue flags match, reading
            ' the stored .Value is reached only when it has one.
            If CountryTable.SortOrder.HasValue <> value.HasValue OrElse (value.HasValue AndAlso CountryTable.SortOrder.Value <> value.Value) Then
                CountryTable.SortOrder = value
                Me.HasChanged = True
                Me.ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
    Public Property Name As String
        Get
            Return nz(CountryTable.fldCountryName, "")
        End Get
        Set(Value As String)
            ' Compares against the getter's nz fallback, so assigning "" to a null name does not
            ' count as a change.
            If Name <> Value Then
                CountryTable.fldCountryName = Value
                HasChanged = True
                ChangeSeverity = SeverityLevel.Major
            End If
        End Set
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Makes string conversion of a Country yield its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
    ''' <summary>
    ''' Releases only the row reference, and marks the object disposed however it was called.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.CountryTable IsNot Nothing Then
                    Me.CountryTable = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region
End Class
