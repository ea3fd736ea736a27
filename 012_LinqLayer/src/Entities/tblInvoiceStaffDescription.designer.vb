Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblInvoiceStaffDescription. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblInvoiceStaffDescription")>  _
Partial Public Class tblInvoiceStaffDescription
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldInvoiceStaffDescriptionID As Integer
    
    Private _fldInvoiceID As System.Nullable(Of Integer)
    
    Private _fldStaffDescription As String
    
    Private _fldStaffOverride As System.Nullable(Of Decimal)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldInvoiceStaffDescriptionID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldInvoiceStaffDescriptionID() As Integer
        Get
            Return Me._fldInvoiceStaffDescriptionID
        End Get
        Set
            If ((Me._fldInvoiceStaffDescriptionID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldInvoiceStaffDescriptionID = value
                Me.SendPropertyChanged("fldInvoiceStaffDescriptionID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffDescription() As String
        Get
            Return Me._fldStaffDescription
        End Get
        Set
            If (String.Equals(Me._fldStaffDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffDescription = value
                Me.SendPropertyChanged("fldStaffDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStaffOverride", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStaffOverride() As System.Nullable(Of Decimal)
        Get
            Return Me._fldStaffOverride
        End Get
        Set
            If (Me._fldStaffOverride.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStaffOverride = value
                Me.SendPropertyChanged("fldStaffOverride")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblInvoiceStaffDescription.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
