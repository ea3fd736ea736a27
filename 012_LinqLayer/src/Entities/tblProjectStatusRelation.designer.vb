Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectStatusRelation. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectStatusRelation")>  _
Partial Public Class tblProjectStatusRelation
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectStatusRelationID As Integer
    
    Private _fldProjectID As System.Nullable(Of Integer)
    
    Private _fldProjectStatusID As System.Nullable(Of Integer)
    
    Private _tblProjectStatus As System.Data.Linq.EntityRef(Of tblProjectStatus)
    
    Public Sub New()
        MyBase.New
        Me._tblProjectStatus = CType(Nothing, System.Data.Linq.EntityRef(Of tblProjectStatus))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="fldID", Storage:="_fldProjectStatusRelationID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusRelationID() As Integer
        Get
            Return Me._fldProjectStatusRelationID
        End Get
        Set
            If ((Me._fldProjectStatusRelationID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusRelationID = value
                Me.SendPropertyChanged("fldProjectStatusRelationID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectID
        End Get
        Set
            If (Me._fldProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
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
                If Me._tblProjectStatus.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldProjectStatusID = value
                Me.SendPropertyChanged("fldProjectStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblProjectStatus_tblProjectStatusRelation", Storage:="_tblProjectStatus", ThisKey:="fldProjectStatusID", OtherKey:="fldStatusID", IsForeignKey:=true)>  _
    Public Property tblProjectStatus() As tblProjectStatus
        Get
            Return Me._tblProjectStatus.Entity
        End Get
        Set
            Dim previousValue As tblProjectStatus = Me._tblProjectStatus.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblProjectStatus.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._tblProjectStatus.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    Me._fldProjectStatusID = value.fldStatusID
                Else
                    Me._fldProjectStatusID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblProjectStatus")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProjectStatusRelation.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
