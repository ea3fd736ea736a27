Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectDescriptionStatusRelationships. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectDescriptionStatusRelationships")>  _
Partial Public Class tblProjectDescriptionStatusRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectStatusRelationshipID As Integer
    
    Private _fldProjectDescriptionID As System.Nullable(Of Integer)
    
    Private _fldProjectStatusID As System.Nullable(Of Integer)
    
    Private _fldSortOrder As System.Nullable(Of Integer)
    
    Private _valTblProjectDescription As System.Data.Linq.EntityRef(Of valTblProjectDescription)
    
    Public Sub New()
        MyBase.New
        Me._valTblProjectDescription = CType(Nothing, System.Data.Linq.EntityRef(Of valTblProjectDescription))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusRelationshipID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusRelationshipID() As Integer
        Get
            Return Me._fldProjectStatusRelationshipID
        End Get
        Set
            If ((Me._fldProjectStatusRelationshipID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusRelationshipID = value
                Me.SendPropertyChanged("fldProjectStatusRelationshipID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescriptionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDescriptionID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectDescriptionID
        End Get
        Set
            If (Me._fldProjectDescriptionID.Equals(value) = false) Then
                If Me._valTblProjectDescription.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldProjectDescriptionID = value
                Me.SendPropertyChanged("fldProjectDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectStatusID
        End Get
        Set
            If (Me._fldProjectStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusID = value
                Me.SendPropertyChanged("fldProjectStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSortOrder", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSortOrder() As System.Nullable(Of Integer)
        Get
            Return Me._fldSortOrder
        End Get
        Set
            If (Me._fldSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSortOrder = value
                Me.SendPropertyChanged("fldSortOrder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblProjectDescription_tblProjectDescriptionStatusRelationship", Storage:="_valTblProjectDescription", ThisKey:="fldProjectDescriptionID", OtherKey:="fldProjectDescID", IsForeignKey:=true)>  _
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
                    previousValue.tblProjectDescriptionStatusRelationships.Remove(Me)
                End If
                Me._valTblProjectDescription.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblProjectDescriptionStatusRelationships.Add(Me)
                    Me._fldProjectDescriptionID = value.fldProjectDescID
                Else
                    Me._fldProjectDescriptionID = CType(Nothing, System.Nullable(Of Integer))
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
            RaiseEvent PropertyChanging(Me, tblProjectDescriptionStatusRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
