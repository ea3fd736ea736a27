Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valtblWorkCodeGroups. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valtblWorkCodeGroups")>  _
Partial Public Class valtblWorkCodeGroup
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldWorkCodeGroupID As Integer
    
    Private _fldBillingDesc As String
    
    Private _fldWorkCodeDepartmentID As System.Nullable(Of Integer)
    
    Private _fldWorkCodeGroupDescription As String
    
    Private _tblWorkCodeGroupRelationships As System.Data.Linq.EntitySet(Of tblWorkCodeGroupRelationship)
    
    Public Sub New()
        MyBase.New
        Me._tblWorkCodeGroupRelationships = New System.Data.Linq.EntitySet(Of tblWorkCodeGroupRelationship)(AddressOf Me.attach_tblWorkCodeGroupRelationships, AddressOf Me.detach_tblWorkCodeGroupRelationships)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeGroupID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeGroupID() As Integer
        Get
            Return Me._fldWorkCodeGroupID
        End Get
        Set
            If ((Me._fldWorkCodeGroupID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeGroupID = value
                Me.SendPropertyChanged("fldWorkCodeGroupID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldBillingDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldBillingDesc() As String
        Get
            Return Me._fldBillingDesc
        End Get
        Set
            If (String.Equals(Me._fldBillingDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldBillingDesc = value
                Me.SendPropertyChanged("fldBillingDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeDepartmentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeDepartmentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeDepartmentID
        End Get
        Set
            If (Me._fldWorkCodeDepartmentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeDepartmentID = value
                Me.SendPropertyChanged("fldWorkCodeDepartmentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeGroupDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeGroupDescription() As String
        Get
            Return Me._fldWorkCodeGroupDescription
        End Get
        Set
            If (String.Equals(Me._fldWorkCodeGroupDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeGroupDescription = value
                Me.SendPropertyChanged("fldWorkCodeGroupDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valtblWorkCodeGroup_tblWorkCodeGroupRelationship", Storage:="_tblWorkCodeGroupRelationships", ThisKey:="fldWorkCodeGroupID", OtherKey:="fldWorkCodeGroupID")>  _
    Public Property tblWorkCodeGroupRelationships() As System.Data.Linq.EntitySet(Of tblWorkCodeGroupRelationship)
        Get
            Return Me._tblWorkCodeGroupRelationships
        End Get
        Set
            Me._tblWorkCodeGroupRelationships.Assign(value)
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valtblWorkCodeGroup.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    Private Sub attach_tblWorkCodeGroupRelationships(ByVal entity As tblWorkCodeGroupRelationship)
        Me.SendPropertyChanging
        entity.valtblWorkCodeGroup = Me
    End Sub
    
    Private Sub detach_tblWorkCodeGroupRelationships(ByVal entity As tblWorkCodeGroupRelationship)
        Me.SendPropertyChanging
        entity.valtblWorkCodeGroup = Nothing
    End Sub
End Class
