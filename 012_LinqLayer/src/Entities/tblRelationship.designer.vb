Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblRelationships. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblRelationships")>  _
Partial Public Class tblRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldRelationshipID As Integer
    
    Private _fldContact1 As System.Nullable(Of Integer)
    
    Private _fldContact2 As System.Nullable(Of Integer)
    
    Private _fldRelationshipTypeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRelationshipID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRelationshipID() As Integer
        Get
            Return Me._fldRelationshipID
        End Get
        Set
            If ((Me._fldRelationshipID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldRelationshipID = value
                Me.SendPropertyChanged("fldRelationshipID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContact1", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContact1() As System.Nullable(Of Integer)
        Get
            Return Me._fldContact1
        End Get
        Set
            If (Me._fldContact1.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContact1 = value
                Me.SendPropertyChanged("fldContact1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldContact2", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldContact2() As System.Nullable(Of Integer)
        Get
            Return Me._fldContact2
        End Get
        Set
            If (Me._fldContact2.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldContact2 = value
                Me.SendPropertyChanged("fldContact2")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldRelationshipTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldRelationshipTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldRelationshipTypeID
        End Get
        Set
            If (Me._fldRelationshipTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldRelationshipTypeID = value
                Me.SendPropertyChanged("fldRelationshipTypeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
