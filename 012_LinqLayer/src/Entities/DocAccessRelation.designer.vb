Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.DocAccessRelation. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.DocAccessRelation")>  _
Partial Public Class DocAccessRelation
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _DocAccessRelationID As Integer
    
    Private _AccessTypeID As System.Nullable(Of Integer)
    
    Private _EmployeeID As System.Nullable(Of Integer)
    
    Private _ObjectID As System.Nullable(Of Integer)
    
    Private _ObjectType As String
    
    Private _valTblFileType As System.Data.Linq.EntityRef(Of valTblFileType)
    
    Private _valTblProjectDescription As System.Data.Linq.EntityRef(Of valTblProjectDescription)
    
    Public Sub New()
        MyBase.New
        Me._valTblFileType = CType(Nothing, System.Data.Linq.EntityRef(Of valTblFileType))
        Me._valTblProjectDescription = CType(Nothing, System.Data.Linq.EntityRef(Of valTblProjectDescription))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocAccessRelationID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DocAccessRelationID() As Integer
        Get
            Return Me._DocAccessRelationID
        End Get
        Set
            If ((Me._DocAccessRelationID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._DocAccessRelationID = value
                Me.SendPropertyChanged("DocAccessRelationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AccessTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AccessTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._AccessTypeID
        End Get
        Set
            If (Me._AccessTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AccessTypeID = value
                Me.SendPropertyChanged("AccessTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._EmployeeID
        End Get
        Set
            If (Me._EmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EmployeeID = value
                Me.SendPropertyChanged("EmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ObjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ObjectID() As System.Nullable(Of Integer)
        Get
            Return Me._ObjectID
        End Get
        Set
            If (Me._ObjectID.Equals(value) = false) Then
                If Me._valTblFileType.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                If Me._valTblProjectDescription.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._ObjectID = value
                Me.SendPropertyChanged("ObjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ObjectType", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ObjectType() As String
        Get
            Return Me._ObjectType
        End Get
        Set
            If (String.Equals(Me._ObjectType, value) = false) Then
                Me.SendPropertyChanging
                Me._ObjectType = value
                Me.SendPropertyChanged("ObjectType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblFileType_DocAccessRelation", Storage:="_valTblFileType", ThisKey:="ObjectID", OtherKey:="fldFileTypeID", IsForeignKey:=true)>  _
    Public Property valTblFileType() As valTblFileType
        Get
            Return Me._valTblFileType.Entity
        End Get
        Set
            Dim previousValue As valTblFileType = Me._valTblFileType.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblFileType.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblFileType.Entity = Nothing
                    previousValue.DocAccessRelations.Remove(Me)
                End If
                Me._valTblFileType.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.DocAccessRelations.Add(Me)
                    Me._ObjectID = value.fldFileTypeID
                Else
                    Me._ObjectID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblFileType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_DocAccessRelation", Storage:="_valTblProjectDescription", ThisKey:="ObjectID", OtherKey:="fldProjectDescID", IsForeignKey:=true)>  _
    Public Property valTblProjectDescription() As valTblProjectDescription
        Get
            Return Me._valTblProjectDescription.Entity
        End Get
        Set
            Dim previousValue As valTblProjectDescription = Me._valTblProjectDescription.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblProjectDescription.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblProjectDescription.Entity = Nothing
                    previousValue.DocAccessRelations.Remove(Me)
                End If
                Me._valTblProjectDescription.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.DocAccessRelations.Add(Me)
                    Me._ObjectID = value.fldProjectDescID
                Else
                    Me._ObjectID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblProjectDescription")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, DocAccessRelation.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
