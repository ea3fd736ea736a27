Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.CheckListItems. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.CheckListItems")>  _
Partial Public Class CheckListItems
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _CheckListItemID As Integer
    
    Private _AssignmentID As System.Nullable(Of Integer)
    
    Private _TaskTypeID As System.Nullable(Of Integer)
    
    Private _Description As String
    
    Private _Completed As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CheckListItemID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property CheckListItemID() As Integer
        Get
            Return Me._CheckListItemID
        End Get
        Set
            If ((Me._CheckListItemID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._CheckListItemID = value
                Me.SendPropertyChanged("CheckListItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AssignmentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property AssignmentID() As System.Nullable(Of Integer)
        Get
            Return Me._AssignmentID
        End Get
        Set
            If (Me._AssignmentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._AssignmentID = value
                Me.SendPropertyChanged("AssignmentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TaskTypeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TaskTypeID() As System.Nullable(Of Integer)
        Get
            Return Me._TaskTypeID
        End Get
        Set
            If (Me._TaskTypeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TaskTypeID = value
                Me.SendPropertyChanged("TaskTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Description", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set
            If (String.Equals(Me._Description, value) = false) Then
                Me.SendPropertyChanging
                Me._Description = value
                Me.SendPropertyChanged("Description")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Completed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Completed() As System.Nullable(Of Boolean)
        Get
            Return Me._Completed
        End Get
        Set
            If (Me._Completed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Completed = value
                Me.SendPropertyChanged("Completed")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, CheckListItems.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
