Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.AssignmentCheckListItemGroup. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.AssignmentCheckListItemGroup")>  _
Partial Public Class AssignmentCheckListItemGroup
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _AssignmentCheckListItemGroupID As Integer
    
    Private _StatusDescriptionID As System.Nullable(Of Integer)
    
    Private _ProjectDescriptionID As System.Nullable(Of Integer)
    
    Private _CheckListItemDescription As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AssignmentCheckListItemGroupID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AssignmentCheckListItemGroupID() As Integer
        Get
            Return Me._AssignmentCheckListItemGroupID
        End Get
        Set
            If ((Me._AssignmentCheckListItemGroupID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._AssignmentCheckListItemGroupID = value
                Me.SendPropertyChanged("AssignmentCheckListItemGroupID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StatusDescriptionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property StatusDescriptionID() As System.Nullable(Of Integer)
        Get
            Return Me._StatusDescriptionID
        End Get
        Set
            If (Me._StatusDescriptionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._StatusDescriptionID = value
                Me.SendPropertyChanged("StatusDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectDescriptionID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectDescriptionID() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectDescriptionID
        End Get
        Set
            If (Me._ProjectDescriptionID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectDescriptionID = value
                Me.SendPropertyChanged("ProjectDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CheckListItemDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CheckListItemDescription() As String
        Get
            Return Me._CheckListItemDescription
        End Get
        Set
            If (String.Equals(Me._CheckListItemDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._CheckListItemDescription = value
                Me.SendPropertyChanged("CheckListItemDescription")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, AssignmentCheckListItemGroup.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
