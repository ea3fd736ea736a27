Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblInvoiceClosings. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblInvoiceClosings")>  _
Partial Public Class valTblInvoiceClosing
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceClosingID As Integer
    
    Private _fldInvoiceClosing As String
    
    Private _fldInvoiceClosingTitle As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceClosingID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceClosingID() As Integer
        Get
            Return Me._fldInvoiceClosingID
        End Get
        Set
            If ((Me._fldInvoiceClosingID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceClosingID = value
                Me.SendPropertyChanged("fldInvoiceClosingID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceClosing", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceClosing() As String
        Get
            Return Me._fldInvoiceClosing
        End Get
        Set
            If (String.Equals(Me._fldInvoiceClosing, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceClosing = value
                Me.SendPropertyChanged("fldInvoiceClosing")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceClosingTitle", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceClosingTitle() As String
        Get
            Return Me._fldInvoiceClosingTitle
        End Get
        Set
            If (String.Equals(Me._fldInvoiceClosingTitle, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceClosingTitle = value
                Me.SendPropertyChanged("fldInvoiceClosingTitle")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblInvoiceClosing.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
