Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoiceProjectDescription. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoiceProjectDescription")>  _
Partial Public Class tblInvoiceProjectDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceProjectDescriptionID As Integer
    
    Private _fldInvoiceID As System.Nullable(Of Integer)
    
    Private _fldInvoiceProjectDescription As String
    
    Private _fldProjectOverride As System.Nullable(Of Decimal)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceProjectDescriptionID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceProjectDescriptionID() As Integer
        Get
            Return Me._fldInvoiceProjectDescriptionID
        End Get
        Set
            If ((Me._fldInvoiceProjectDescriptionID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceProjectDescriptionID = value
                Me.SendPropertyChanged("fldInvoiceProjectDescriptionID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldInvoiceID
        End Get
        Set
            If (Me._fldInvoiceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceID = value
                Me.SendPropertyChanged("fldInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceProjectDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceProjectDescription() As String
        Get
            Return Me._fldInvoiceProjectDescription
        End Get
        Set
            If (String.Equals(Me._fldInvoiceProjectDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceProjectDescription = value
                Me.SendPropertyChanged("fldInvoiceProjectDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectOverride", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectOverride() As System.Nullable(Of Decimal)
        Get
            Return Me._fldProjectOverride
        End Get
        Set
            If (Me._fldProjectOverride.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectOverride = value
                Me.SendPropertyChanged("fldProjectOverride")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoiceProjectDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
