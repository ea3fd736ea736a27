' Presents valTblEntityType rows as EntityType objects and manages a refreshable list of them.
' EntityType setters write through to the wrapped row and set HasChanged only when the value
' actually differs. EntityTypeManager works through the db context it inherits. Its Boolean and
' parameterless constructors first copy fldEntityType into blank descriptions with a SQL update,
' then load rows filtered by company type and the Current flag. Save inserts rows whose ID is
' still 0, submits the changes, and raises an added or a modified notification depending on IsNew.
Imports System.ComponentModel

Public Class EntityType

    Inherits ManagedDTO

    Private _EntityTable As valTblEntityType
    Private _isNew As Boolean = False

    ''' <summary>
    ''' A new type starts as current and not individual, with an empty description. IsNew is set so
    ''' that its first Save raises an added event rather than a modified one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _isNew = True
        EntityTable = New valTblEntityType
        EntityTable.fldisIndividual = False
        EntityTable.fldCurrent = True
        EntityTable.fldEntityTypeDesc = String.Empty
    End Sub
    ''' <summary>
    ''' Wrapping an existing row leaves IsNew False.
    ''' </summary>
    Sub New(ByVal Entity As valTblEntityType)

        MyBase.New()
        EntityTable = Entity

    End Sub
    Public Property IsNew As Boolean
        Get
            Return _isNew
        End Get
        Set(value As Boolean)
            _isNew = value
        End Set
    End Property

    ''' <summary>
    ''' DataSource is the same row as EntityTable, exposed as Object to the base class.
    ''' </summary>
    Public Overrides Property DataSource As Object
        Get
            Return EntityTable
        End Get
        Set(value As Object)
            EntityTable = value
        End Set
    End Property

    Public Property EntityTable() As valTblEntityType
        Get
            Return _EntityTable
        End Get
        Set(ByVal value As valTblEntityType)
            _EntityTable = value
        End Set
    End Property

    ''' <summary>
    ''' Identity is the database key, so it stays 0 until the row has been inserted.
    ''' </summary>
    Public Overrides ReadOnly Property Identity As Integer
        Get
            Return EntityTypeID
        End Get
    End Property


    Public Property EntityTypeID() As Integer
        Get
            If EntityTable IsNot Nothing Then Return nz(EntityTable.fldEntityTypeID, 0)


        End Get

        Set(ByVal value As Integer)
            EntityTable.fldEntityTypeID = value

        End Set
    End Property

    Public Property Description() As String
        Get
            If EntityTable IsNot Nothing Then Return nz(EntityTable.fldEntityTypeDesc, "")

            Return ""
        End Get

        Set(ByVal value As String)
            ' Assigning the same text again leaves HasChanged untouched.
            If Description <> value Then
                EntityTable.fldEntityTypeDesc = value
                HasChanged = True
            End If

        End Set
    End Property
    Public Property DescriptionShort() As String
        Get
            DescriptionShort = nz(EntityTable.fldEntityType, "")
        End Get
        Set(ByVal value As String)
            If DescriptionShort <> value Then
                EntityTable.fldEntityType = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property EntityTypeType As Integer
        Get
            EntityTypeType = CInt(nz(EntityTable.fldEntityTypeType, 0))
        End Get
        Set(value As Integer)

            If EntityTypeType <> value Then
                EntityTable.fldEntityTypeType = value
                HasChanged = True
            End If
        End Set
    End Property
    Public Property EntityTypeNumber As Integer
        Get
            EntityTypeNumber = CInt(nz(EntityTable.fldEntityTypeNumber, 0))
        End Get
        Set(value As Integer)

            If EntityTypeNumber <> value Then
                EntityTable.fldEntityTypeNumber = value
                HasChanged = True
            End If
        End Set
    End Property


    Public Property Current() As Boolean
        Get
            Current = CBool(nz(EntityTable.fldCurrent, False))
        End Get
        Set(ByVal Value As Boolean)


            If Current <> Value Then
                EntityTable.fldCurrent = Value

                HasChanged = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Each read opens a separate short-lived context and runs a count query against tblContacts
    ''' for this type's ID.
    ''' </summary>
    Public ReadOnly Property IsInUse As Boolean
        Get
            Dim bolReturn As Boolean = False
            Using db As PelriNorDataContext = New PelriNorDataContext(GetSQLConnectionString(120))
                bolReturn = (From x In db.tblContacts
                             Where x.fldEntityTypeID = Me.EntityTypeID
                             Select x).Count > 0
            End Using
            Return bolReturn
        End Get

    End Property
    Public Property isIndividual() As Boolean
        Get
            isIndividual = CBool(nz(EntityTable.fldisIndividual, False))
        End Get
        Set(ByVal Value As Boolean)


            If isIndividual <> Value Then
                EntityTable.fldisIndividual = Value

                HasChanged = True
            End If

        End Set
    End Property

    ''' <summary>
    ''' Only the reference to the row is dropped, and disposedValue is set even when disposing is
    ''' False.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then
            If disposing Then
                If EntityTable IsNot Nothing Then
                    EntityTable = Nothing
                End If

            End If

        End If
        disposedValue = True

    End Sub

End Class

Public Class EntityTypeManager
    Inherits IRefreshableList(Of EntityType)

    Public Sub New()

        MyBase.New()
        ' Blank or null descriptions are filled from fldEntityType before loading, so every listed
        ' type has text to sort and display by.
        RunSQL("UPDATE valTblEntityTypes SET fldEntityTypeDesc = fldEntityType WHERE ISNULL(fldEntityTypeDesc, '') = ''")
        Refresh(False)


    End Sub
    Public Sub New(ByVal Current As Boolean)
        MyBase.New()
        RunSQL("UPDATE valTblEntityTypes SET fldEntityTypeDesc = fldEntityType WHERE ISNULL(fldEntityTypeDesc, '') = ''")
        Refresh(Current)
    End Sub

    ''' <summary>
    ''' Loads only the rows matching this ID, without the description fix-up or the company-type
    ''' filter, then raises the refreshed event.
    ''' </summary>
    Public Sub New(ByVal entityTypeID As Integer)

        MyBase.New()

        Clear()

        For Each Entity As valTblEntityType In From x In db.valTblEntityTypes Where x.fldEntityTypeID = entityTypeID
            Dim oTD As New EntityType(Entity)
            Add(oTD)
        Next
        RaiseListRefreshed(Me.GetType)


    End Sub

    Public Overrides Function AddNew() As EntityType

        Dim oTD As New EntityType
        ' Refresh loads only EntityTypeType 2 when the company type is not 1, so giving new types
        ' 2 keeps them visible after a refresh.
        oTD.EntityTypeType = 2
        Add(oTD)
        Return oTD

    End Function

    Public Overrides Sub Save()

        For Each eTD As EntityType In Me

            If eTD.HasChanged Then

                Save(eTD)

            End If

        Next eTD

    End Sub

    ''' <summary>
    ''' An ID of 0 queues the row for insert; otherwise the context already tracks the row and the
    ''' submit sends its edits. IsNew chooses the notification: a type built with the parameterless
    ''' constructor raises RaiseAdded on its first save, and each later save raises RaiseModified.
    ''' </summary>
    Public Overrides Sub Save(ByVal entity As EntityType)

        If entity.HasChanged Then
            If entity.EntityTypeID = 0 Then

                db.valTblEntityTypes.InsertOnSubmit(entity.EntityTable)
            End If
            SubmitChanges(db)
            If entity.IsNew Then
                Me.RaiseAdded(entity)

            Else
                Me.RaiseModified(entity)
            End If
            entity.IsNew = False
        End If


    End Sub

    ''' <summary>
    ''' A type that was never saved (ID 0) is only removed from the list.
    ''' </summary>
    Public Overrides Sub Delete(ByVal entity As EntityType)

        If entity.EntityTypeID <> 0 Then

            db.valTblEntityTypes.DeleteOnSubmit(entity.EntityTable)

            SubmitChanges(db)

        End If

        Me.Remove(entity)

    End Sub

    Public Overloads Sub Refresh(ByVal Current As Boolean, Optional Reload As Boolean = False)

        ' SuspendNotifications is set around the clear and refill, and one RaiseListRefreshed
        ' follows after it is reset.
        SuspendNotifications = True

        Me.Clear()

        ' With Reload, the context re-reads valTblEntityTypes, and KeepChanges keeps edits made in
        ' memory but not yet saved.
        If Reload Then db.Refresh(System.Data.Linq.RefreshMode.KeepChanges, db.valTblEntityTypes)

        ' Company type 1 sees every entity type, while any other company type sees only
        ' fldEntityTypeType 2. In both cases Refresh(True) skips a row whose fldCurrent is False,
        ' and Refresh(False) keeps it.
        If GetCompanyType() = 1 Then

            For Each Entity As valTblEntityType In From x In db.valTblEntityTypes Order By x.fldEntityTypeDesc
                If Not Current OrElse Entity.fldCurrent Then
                    Dim oTD As New EntityType(Entity)
                    Me.Add(oTD)
                End If
            Next Entity
        Else
            For Each Entity As valTblEntityType In From x In db.valTblEntityTypes Where x.fldEntityTypeType = 2 Order By x.fldEntityTypeDesc
                If Not Current OrElse Entity.fldCurrent Then
                    Dim oTD As New EntityType(Entity)
                    Me.Add(oTD)
                End If
            Next Entity
        End If

        SuspendNotifications = False

        RaiseListRefreshed(Me.GetType)
    End Sub

    ''' <summary>
    ''' The list is searched first, and an item found there is re-read in place. Otherwise the row
    ''' is fetched from the database and appended; if neither has it, nothing happens.
    ''' </summary>
    Public Overrides Sub RefreshItem(itemID As Integer)

        Dim entity As EntityType = Me.FirstOrDefault(Function(x) x.EntityTypeID = itemID)
        If entity Is Nothing Then

            Dim Entity1 As valTblEntityType

            Entity1 = (From x In db.valTblEntityTypes Where x.fldEntityTypeID = itemID).FirstOrDefault

            If Entity1 IsNot Nothing Then

                Me.Add(New EntityType(Entity1))

                Exit Sub

            End If

        Else

            RefreshItem(entity)

        End If

    End Sub
    Public Overrides Sub RefreshItem(itm As EntityType)

        ' OverwriteCurrentValues replaces in-memory edits to this row with the database values.
        db.Refresh(System.Data.Linq.RefreshMode.OverwriteCurrentValues, itm.EntityTable)

    End Sub

End Class
