Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblFileNames. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblFileNames")>  _
Partial Public Class tblFileNames
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldFileNameID As Integer
    
    Private _fldFileNameDesc As String
    
    Private _fldFileNameMergeFields As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFileNameID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFileNameID() As Integer
        Get
            Return Me._fldFileNameID
        End Get
        Set
            If ((Me._fldFileNameID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldFileNameID = value
                Me.SendPropertyChanged("fldFileNameID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFileNameDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFileNameDesc() As String
        Get
            Return Me._fldFileNameDesc
        End Get
        Set
            If (String.Equals(Me._fldFileNameDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFileNameDesc = value
                Me.SendPropertyChanged("fldFileNameDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFileNameMergeFields", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFileNameMergeFields() As String
        Get
            Return Me._fldFileNameMergeFields
        End Get
        Set
            If (String.Equals(Me._fldFileNameMergeFields, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFileNameMergeFields = value
                Me.SendPropertyChanged("fldFileNameMergeFields")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblFileNames.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
