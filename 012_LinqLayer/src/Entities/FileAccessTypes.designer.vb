Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.FileAccessTypes. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FileAccessTypes")>  _
Partial Public Class FileAccessTypes
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _FileAccessTypeID As Integer
    
    Private _DeleteFile As System.Nullable(Of Boolean)
    
    Private _Description As String
    
    Private _Email As System.Nullable(Of Boolean)
    
    Private _List As System.Nullable(Of Boolean)
    
    Private _Portal As System.Nullable(Of Boolean)
    
    Private _ReadFile As System.Nullable(Of Boolean)
    
    Private _Write As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FileAccessTypeID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FileAccessTypeID() As Integer
        Get
            Return Me._FileAccessTypeID
        End Get
        Set
            If ((Me._FileAccessTypeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._FileAccessTypeID = value
                Me.SendPropertyChanged("FileAccessTypeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DeleteFile", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DeleteFile() As System.Nullable(Of Boolean)
        Get
            Return Me._DeleteFile
        End Get
        Set
            If (Me._DeleteFile.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DeleteFile = value
                Me.SendPropertyChanged("DeleteFile")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Email", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Email() As System.Nullable(Of Boolean)
        Get
            Return Me._Email
        End Get
        Set
            If (Me._Email.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Email = value
                Me.SendPropertyChanged("Email")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_List", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property List() As System.Nullable(Of Boolean)
        Get
            Return Me._List
        End Get
        Set
            If (Me._List.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._List = value
                Me.SendPropertyChanged("List")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Portal() As System.Nullable(Of Boolean)
        Get
            Return Me._Portal
        End Get
        Set
            If (Me._Portal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Portal = value
                Me.SendPropertyChanged("Portal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReadFile", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ReadFile() As System.Nullable(Of Boolean)
        Get
            Return Me._ReadFile
        End Get
        Set
            If (Me._ReadFile.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ReadFile = value
                Me.SendPropertyChanged("ReadFile")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Write", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Write() As System.Nullable(Of Boolean)
        Get
            Return Me._Write
        End Get
        Set
            If (Me._Write.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Write = value
                Me.SendPropertyChanged("Write")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, FileAccessTypes.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
