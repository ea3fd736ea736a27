Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblPaymentInvoice. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblPaymentInvoice")>  _
Partial Public Class tblPaymentInvoice
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldPaymentInvoiceID As Integer
    
    Private _Portal2ID As System.Nullable(Of Integer)
    
    Private _PortalID As System.Nullable(Of Integer)
    
    Private _fldDebitMemoID As System.Nullable(Of Integer)
    
    Private _fldPIAmount As System.Nullable(Of Double)
    
    Private _fldPICreditMemoID As System.Nullable(Of Integer)
    
    Private _fldPIDate As System.Nullable(Of Date)
    
    Private _fldPIInclude As System.Nullable(Of Boolean)
    
    Private _fldPIInvoiceID As System.Nullable(Of Integer)
    
    Private _fldPIPaymentID As System.Nullable(Of Integer)
    
    Private _tblInvoice As System.Data.Linq.EntityRef(Of tblInvoice)
    
    Private _tblPayment As System.Data.Linq.EntityRef(Of tblPayment)
    
    Public Sub New()
        MyBase.New
        Me._tblInvoice = CType(Nothing, System.Data.Linq.EntityRef(Of tblInvoice))
        Me._tblPayment = CType(Nothing, System.Data.Linq.EntityRef(Of tblPayment))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaymentInvoiceID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaymentInvoiceID() As Integer
        Get
            Return Me._fldPaymentInvoiceID
        End Get
        Set
            If ((Me._fldPaymentInvoiceID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldPaymentInvoiceID = value
                Me.SendPropertyChanged("fldPaymentInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Portal2ID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Portal2ID() As System.Nullable(Of Integer)
        Get
            Return Me._Portal2ID
        End Get
        Set
            If (Me._Portal2ID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Portal2ID = value
                Me.SendPropertyChanged("Portal2ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PortalID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PortalID() As System.Nullable(Of Integer)
        Get
            Return Me._PortalID
        End Get
        Set
            If (Me._PortalID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PortalID = value
                Me.SendPropertyChanged("PortalID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDebitMemoID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDebitMemoID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDebitMemoID
        End Get
        Set
            If (Me._fldDebitMemoID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDebitMemoID = value
                Me.SendPropertyChanged("fldDebitMemoID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPIAmount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPIAmount() As System.Nullable(Of Double)
        Get
            Return Me._fldPIAmount
        End Get
        Set
            If (Me._fldPIAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPIAmount = value
                Me.SendPropertyChanged("fldPIAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPICreditMemoID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPICreditMemoID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPICreditMemoID
        End Get
        Set
            If (Me._fldPICreditMemoID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPICreditMemoID = value
                Me.SendPropertyChanged("fldPICreditMemoID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPIDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPIDate() As System.Nullable(Of Date)
        Get
            Return Me._fldPIDate
        End Get
        Set
            If (Me._fldPIDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPIDate = value
                Me.SendPropertyChanged("fldPIDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPIInclude", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPIInclude() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPIInclude
        End Get
        Set
            If (Me._fldPIInclude.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPIInclude = value
                Me.SendPropertyChanged("fldPIInclude")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPIInvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPIInvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPIInvoiceID
        End Get
        Set
            If (Me._fldPIInvoiceID.Equals(value) = false) Then
                If Me._tblInvoice.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldPIInvoiceID = value
                Me.SendPropertyChanged("fldPIInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPIPaymentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPIPaymentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldPIPaymentID
        End Get
        Set
            If (Me._fldPIPaymentID.Equals(value) = false) Then
                If Me._tblPayment.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldPIPaymentID = value
                Me.SendPropertyChanged("fldPIPaymentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblInvoice_tblPaymentInvoice", Storage:="_tblInvoice", ThisKey:="fldPIInvoiceID", OtherKey:="fldInvoiceID", IsForeignKey:=true)>  _
    Public Property tblInvoice() As tblInvoice
        Get
            Return Me._tblInvoice.Entity
        End Get
        Set
            Dim previousValue As tblInvoice = Me._tblInvoice.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblInvoice.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblInvoice.Entity = Nothing
                    previousValue.tblPaymentInvoices.Remove(Me)
                End If
                Me._tblInvoice.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblPaymentInvoices.Add(Me)
                    Me._fldPIInvoiceID = value.fldInvoiceID
                Else
                    Me._fldPIInvoiceID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblInvoice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblPayment_tblPaymentInvoice", Storage:="_tblPayment", ThisKey:="fldPIPaymentID", OtherKey:="fldPaymentID", IsForeignKey:=true)>  _
    Public Property tblPayment() As tblPayment
        Get
            Return Me._tblPayment.Entity
        End Get
        Set
            Dim previousValue As tblPayment = Me._tblPayment.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._tblPayment.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._tblPayment.Entity = Nothing
                    previousValue.tblPaymentInvoices.Remove(Me)
                End If
                Me._tblPayment.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblPaymentInvoices.Add(Me)
                    Me._fldPIPaymentID = value.fldPaymentID
                Else
                    Me._fldPIPaymentID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("tblPayment")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblPaymentInvoice.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
