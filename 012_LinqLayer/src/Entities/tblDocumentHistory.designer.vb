Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDocumentHistory. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDocumentHistory")>  _
Partial Public Class tblDocumentHistory
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDocumentHistoryID As Integer
    
    Private _fldDateTime As System.Nullable(Of Date)
    
    Private _fldDocumentID As System.Nullable(Of Integer)
    
    Private _fldEmployeeID As System.Nullable(Of Integer)
    
    Private _fldType As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentHistoryID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentHistoryID() As Integer
        Get
            Return Me._fldDocumentHistoryID
        End Get
        Set
            If ((Me._fldDocumentHistoryID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentHistoryID = value
                Me.SendPropertyChanged("fldDocumentHistoryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDateTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDateTime() As System.Nullable(Of Date)
        Get
            Return Me._fldDateTime
        End Get
        Set
            If (Me._fldDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDateTime = value
                Me.SendPropertyChanged("fldDateTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDocumentID
        End Get
        Set
            If (Me._fldDocumentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentID = value
                Me.SendPropertyChanged("fldDocumentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEmployeeID
        End Get
        Set
            If (Me._fldEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEmployeeID = value
                Me.SendPropertyChanged("fldEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldType", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldType() As System.Nullable(Of Integer)
        Get
            Return Me._fldType
        End Get
        Set
            If (Me._fldType.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldType = value
                Me.SendPropertyChanged("fldType")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblDocumentHistory.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
