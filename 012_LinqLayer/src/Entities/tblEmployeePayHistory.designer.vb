Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblEmployeePayHistory. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblEmployeePayHistory")>  _
Partial Public Class tblEmployeePayHistory
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldHistoryID As Integer
    
    Private _fldHistoryDate As System.Nullable(Of Date)
    
    Private _fldHistoryEmployeeID As System.Nullable(Of Integer)
    
    Private _fldHistoryEmployeePay As System.Nullable(Of Double)
    
    Private _fldHistoryNote As String
    
    Private _fldHistoryTitle As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryID() As Integer
        Get
            Return Me._fldHistoryID
        End Get
        Set
            If ((Me._fldHistoryID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryID = value
                Me.SendPropertyChanged("fldHistoryID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryDate() As System.Nullable(Of Date)
        Get
            Return Me._fldHistoryDate
        End Get
        Set
            If (Me._fldHistoryDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryDate = value
                Me.SendPropertyChanged("fldHistoryDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldHistoryEmployeeID
        End Get
        Set
            If (Me._fldHistoryEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryEmployeeID = value
                Me.SendPropertyChanged("fldHistoryEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryEmployeePay", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryEmployeePay() As System.Nullable(Of Double)
        Get
            Return Me._fldHistoryEmployeePay
        End Get
        Set
            If (Me._fldHistoryEmployeePay.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryEmployeePay = value
                Me.SendPropertyChanged("fldHistoryEmployeePay")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryNote() As String
        Get
            Return Me._fldHistoryNote
        End Get
        Set
            If (String.Equals(Me._fldHistoryNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryNote = value
                Me.SendPropertyChanged("fldHistoryNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldHistoryTitle", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldHistoryTitle() As String
        Get
            Return Me._fldHistoryTitle
        End Get
        Set
            If (String.Equals(Me._fldHistoryTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._fldHistoryTitle = value
                Me.SendPropertyChanged("fldHistoryTitle")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, tblEmployeePayHistory.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
