Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblWorkCodeDeptRelationships. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblWorkCodeDeptRelationships")>  _
Partial Public Class tblWorkCodeDeptRelationship
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldWorkCodeDeptRelationshipID As Integer
    
    Private _fldWorkCodeDeptID As System.Nullable(Of Integer)
    
    Private _fldWorkCodeID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeDeptRelationshipID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeDeptRelationshipID() As Integer
        Get
            Return Me._fldWorkCodeDeptRelationshipID
        End Get
        Set
            If ((Me._fldWorkCodeDeptRelationshipID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeDeptRelationshipID = value
                Me.SendPropertyChanged("fldWorkCodeDeptRelationshipID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeDeptID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeDeptID() As System.Nullable(Of Integer)
        Get
            Return Me._fldWorkCodeDeptID
        End Get
        Set
            If (Me._fldWorkCodeDeptID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeDeptID = value
                Me.SendPropertyChanged("fldWorkCodeDeptID")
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
                Me.SendPropertyChanging
                Me._fldWorkCodeID = value
                Me.SendPropertyChanged("fldWorkCodeID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblWorkCodeDeptRelationship.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
