Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblWorkCodeGroupRelationships. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblWorkCodeGroupRelationships")>  _
Partial Public Class tblWorkCodeGroupRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldWorkCodeGroupRelationshipID As Integer
    
    Private _fldWorkCodeGroupID As System.Nullable(Of Integer)
    
    Private _fldWorkCodeID As System.Nullable(Of Integer)
    
    Private _valtblWorkCodeGroup As System.Data.Linq.EntityRef(Of valtblWorkCodeGroup)
    
    Private _valTblWorkCode As System.Data.Linq.EntityRef(Of valTblWorkCode)
    
    Public Sub New()
        MyBase.New
        Me._valtblWorkCodeGroup = CType(Nothing, System.Data.Linq.EntityRef(Of valtblWorkCodeGroup))
        Me._valTblWorkCode = CType(Nothing, System.Data.Linq.EntityRef(Of valTblWorkCode))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeGroupRelationshipID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeGroupRelationshipID() As Integer
        Get
            Return Me._fldWorkCodeGroupRelationshipID
        End Get
        Set
            If ((Me._fldWorkCodeGroupRelationshipID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeGroupRelationshipID = value
                Me.SendPropertyChanged("fldWorkCodeGroupRelationshipID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeGroupID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeGroupID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeGroupID
        End Get
        Set
            If (Me._fldWorkCodeGroupID.Equals(value) = false) Then
                If Me._valtblWorkCodeGroup.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._fldWorkCodeGroupID = value
                Me.SendPropertyChanged("fldWorkCodeGroupID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeID
        End Get
        Set
            If (Me._fldWorkCodeID.Equals(value) = false) Then
                If Me._valTblWorkCode.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._fldWorkCodeID = value
                Me.SendPropertyChanged("fldWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valtblWorkCodeGroup_tblWorkCodeGroupRelationship", Storage:="_valtblWorkCodeGroup", ThisKey:="fldWorkCodeGroupID", OtherKey:="fldWorkCodeGroupID", IsForeignKey:=true)>  _
    Public Property valtblWorkCodeGroup() As valtblWorkCodeGroup
        Get
            Return Me._valtblWorkCodeGroup.Entity
        End Get
        Set
            Dim previousValue As valtblWorkCodeGroup = Me._valtblWorkCodeGroup.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valtblWorkCodeGroup.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valtblWorkCodeGroup.Entity = Nothing
                    previousValue.tblWorkCodeGroupRelationships.Remove(Me)
                End If
                Me._valtblWorkCodeGroup.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblWorkCodeGroupRelationships.Add(Me)
                    Me._fldWorkCodeGroupID = value.fldWorkCodeGroupID
                Else
                    Me._fldWorkCodeGroupID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valtblWorkCodeGroup")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblWorkCode_tblWorkCodeGroupRelationship", Storage:="_valTblWorkCode", ThisKey:="fldWorkCodeID", OtherKey:="fldWorkCodeID", IsForeignKey:=true)>  _
    Public Property valTblWorkCode() As valTblWorkCode
        Get
            Return Me._valTblWorkCode.Entity
        End Get
        Set
            Dim previousValue As valTblWorkCode = Me._valTblWorkCode.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblWorkCode.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._valTblWorkCode.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    Me._fldWorkCodeID = value.fldWorkCodeID
                Else
                    Me._fldWorkCodeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblWorkCode")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblWorkCodeGroupRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
