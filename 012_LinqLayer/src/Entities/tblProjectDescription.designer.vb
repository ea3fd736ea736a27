Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblProjectDescriptions. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblProjectDescriptions")>  _
Partial Public Class tblProjectDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldProjectID As Integer
    
    Private _ProjectDesc As String
    
    Private _fldProjectAlias As String
    
    Private _fldProjectContactID As System.Nullable(Of Integer)
    
    Private _fldProjectYear As System.Nullable(Of Integer)
    
    Private _fldProjectCompleted As System.Nullable(Of Boolean)
    
    Private _fldProjectDescription As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectID() As Integer
        Get
            Return Me._fldProjectID
        End Get
        Set
            If ((Me._fldProjectID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldProjectID = value
                Me.SendPropertyChanged("fldProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectDesc() As String
        Get
            Return Me._ProjectDesc
        End Get
        Set
            If (String.Equals(Me._ProjectDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectDesc = value
                Me.SendPropertyChanged("ProjectDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectAlias", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectAlias() As String
        Get
            Return Me._fldProjectAlias
        End Get
        Set
            If (String.Equals(Me._fldProjectAlias, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectAlias = value
                Me.SendPropertyChanged("fldProjectAlias")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectContactID
        End Get
        Set
            If (Me._fldProjectContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectContactID = value
                Me.SendPropertyChanged("fldProjectContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectYear", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectYear() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectYear
        End Get
        Set
            If (Me._fldProjectYear.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectYear = value
                Me.SendPropertyChanged("fldProjectYear")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldProjectCompleted
        End Get
        Set
            If (Me._fldProjectCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectCompleted = value
                Me.SendPropertyChanged("fldProjectCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectDescription() As String
        Get
            Return Me._fldProjectDescription
        End Get
        Set
            If (String.Equals(Me._fldProjectDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectDescription = value
                Me.SendPropertyChanged("fldProjectDescription")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblProjectDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
