Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDepositPayment. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDepositPayment")>  _
Partial Public Class tblDepositPayment
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDepositPaymentID As Integer
    
    Private _fldDPDepositID As System.Nullable(Of Integer)
    
    Private _fldDPPaymentID As System.Nullable(Of Integer)
    
    Private _tblPayment As System.Data.Linq.EntityRef(Of tblPayment)
    
    Public Sub New()
        MyBase.New
        Me._tblPayment = CType(Nothing, System.Data.Linq.EntityRef(Of tblPayment))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDepositPaymentID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDepositPaymentID() As Integer
        Get
            Return Me._fldDepositPaymentID
        End Get
        Set
            If ((Me._fldDepositPaymentID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDepositPaymentID = value
                Me.SendPropertyChanged("fldDepositPaymentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDPDepositID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDPDepositID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDPDepositID
        End Get
        Set
            If (Me._fldDPDepositID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDPDepositID = value
                Me.SendPropertyChanged("fldDPDepositID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDPPaymentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDPPaymentID() As System.Nullable(Of Integer)
        Get
            Return Me._fldDPPaymentID
        End Get
        Set
            If (Me._fldDPPaymentID.Equals(value) = false) Then
                If Me._tblPayment.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldDPPaymentID = value
                Me.SendPropertyChanged("fldDPPaymentID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblPayment_tblDepositPayment", Storage:="_tblPayment", ThisKey:="fldDPPaymentID", OtherKey:="fldPaymentID", IsForeignKey:=true)>  _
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
                    previousValue.tblDepositPayments.Remove(Me)
                End If
                Me._tblPayment.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblDepositPayments.Add(Me)
                    Me._fldDPPaymentID = value.fldPaymentID
                Else
                    Me._fldDPPaymentID = CType(Nothing, System.Nullable(Of Integer))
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
            RaiseEvent PropertyChanging(Me, tblDepositPayment.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
