Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoiceGroupDescription. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoiceGroupDescription")>  _
Partial Public Class tblInvoiceGroupDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceGroupDescriptionID As Integer
    
    Private _fldInvoiceID As System.Nullable(Of Integer)
    
    Private _fldGroupDescription As String
    
    Private _fldGroupOverride As System.Nullable(Of Decimal)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceGroupDescriptionID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceGroupDescriptionID() As Integer
        Get
            Return Me._fldInvoiceGroupDescriptionID
        End Get
        Set
            If ((Me._fldInvoiceGroupDescriptionID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceGroupDescriptionID = value
                Me.SendPropertyChanged("fldInvoiceGroupDescriptionID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGroupDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGroupDescription() As String
        Get
            Return Me._fldGroupDescription
        End Get
        Set
            If (String.Equals(Me._fldGroupDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldGroupDescription = value
                Me.SendPropertyChanged("fldGroupDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldGroupOverride", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldGroupOverride() As System.Nullable(Of Decimal)
        Get
            Return Me._fldGroupOverride
        End Get
        Set
            If (Me._fldGroupOverride.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldGroupOverride = value
                Me.SendPropertyChanged("fldGroupOverride")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoiceGroupDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
