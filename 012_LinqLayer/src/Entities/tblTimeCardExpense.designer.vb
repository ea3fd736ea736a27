Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblTimeCardExpense. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblTimeCardExpense")>  _
Partial Public Class tblTimeCardExpense
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldTCExpenseID As Integer
    
    Private _IsTaxable As System.Nullable(Of Boolean)
    
    Private _fldTCExpenseAmount As System.Nullable(Of Decimal)
    
    Private _fldTCExpenseBillable As System.Nullable(Of Boolean)
    
    Private _fldTCExpenseCodeID As System.Nullable(Of Integer)
    
    Private _fldTCExpenseDesc As String
    
    Private _fldTCExpenseInvoiceCodeID As System.Nullable(Of Integer)
    
    Private _fldTCExpenseMarkupAmt As System.Nullable(Of Double)
    
    Private _fldTCExpenseMarkupDate As System.Nullable(Of Date)
    
    Private _fldTCExpenseReimburse As System.Nullable(Of Boolean)
    
    Private _fldTCExpenseTimeCardID As System.Nullable(Of Integer)
    
    Private _valTblTimeCardExpenseCode As System.Data.Linq.EntityRef(Of valTblTimeCardExpenseCode)
    
    Public Sub New()
        MyBase.New
        Me._valTblTimeCardExpenseCode = CType(Nothing, System.Data.Linq.EntityRef(Of valTblTimeCardExpenseCode))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseID() As Integer
        Get
            Return Me._fldTCExpenseID
        End Get
        Set
            If ((Me._fldTCExpenseID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseID = value
                Me.SendPropertyChanged("fldTCExpenseID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsTaxable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property IsTaxable() As System.Nullable(Of Boolean)
        Get
            Return Me._IsTaxable
        End Get
        Set
            If (Me._IsTaxable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._IsTaxable = value
                Me.SendPropertyChanged("IsTaxable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseAmount", DbType:="Money", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseAmount() As System.Nullable(Of Decimal)
        Get
            Return Me._fldTCExpenseAmount
        End Get
        Set
            If (Me._fldTCExpenseAmount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseAmount = value
                Me.SendPropertyChanged("fldTCExpenseAmount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseBillable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseBillable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTCExpenseBillable
        End Get
        Set
            If (Me._fldTCExpenseBillable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseBillable = value
                Me.SendPropertyChanged("fldTCExpenseBillable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTCExpenseCodeID
        End Get
        Set
            If (Me._fldTCExpenseCodeID.Equals(value) = false) Then
                If Me._valTblTimeCardExpenseCode.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._fldTCExpenseCodeID = value
                Me.SendPropertyChanged("fldTCExpenseCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseDesc", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseDesc() As String
        Get
            Return Me._fldTCExpenseDesc
        End Get
        Set
            If (String.Equals(Me._fldTCExpenseDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseDesc = value
                Me.SendPropertyChanged("fldTCExpenseDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseInvoiceCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseInvoiceCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTCExpenseInvoiceCodeID
        End Get
        Set
            If (Me._fldTCExpenseInvoiceCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseInvoiceCodeID = value
                Me.SendPropertyChanged("fldTCExpenseInvoiceCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseMarkupAmt", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseMarkupAmt() As System.Nullable(Of Double)
        Get
            Return Me._fldTCExpenseMarkupAmt
        End Get
        Set
            If (Me._fldTCExpenseMarkupAmt.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseMarkupAmt = value
                Me.SendPropertyChanged("fldTCExpenseMarkupAmt")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseMarkupDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseMarkupDate() As System.Nullable(Of Date)
        Get
            Return Me._fldTCExpenseMarkupDate
        End Get
        Set
            If (Me._fldTCExpenseMarkupDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseMarkupDate = value
                Me.SendPropertyChanged("fldTCExpenseMarkupDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseReimburse", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseReimburse() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTCExpenseReimburse
        End Get
        Set
            If (Me._fldTCExpenseReimburse.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseReimburse = value
                Me.SendPropertyChanged("fldTCExpenseReimburse")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTCExpenseTimeCardID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTCExpenseTimeCardID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTCExpenseTimeCardID
        End Get
        Set
            If (Me._fldTCExpenseTimeCardID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTCExpenseTimeCardID = value
                Me.SendPropertyChanged("fldTCExpenseTimeCardID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="valTblTimeCardExpenseCode_tblTimeCardExpense", Storage:="_valTblTimeCardExpenseCode", ThisKey:="fldTCExpenseCodeID", OtherKey:="fldTCExpenseCodeID", IsForeignKey:=true)>  _
    Public Property valTblTimeCardExpenseCode() As valTblTimeCardExpenseCode
        Get
            Return Me._valTblTimeCardExpenseCode.Entity
        End Get
        Set
            Dim previousValue As valTblTimeCardExpenseCode = Me._valTblTimeCardExpenseCode.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._valTblTimeCardExpenseCode.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If ((previousValue Is Nothing)  _
                            = false) Then
                    Me._valTblTimeCardExpenseCode.Entity = Nothing
                    previousValue.tblTimeCardExpenses.Remove(Me)
                End If
                Me._valTblTimeCardExpenseCode.Entity = value
                If ((value Is Nothing)  _
                            = false) Then
                    value.tblTimeCardExpenses.Add(Me)
                    Me._fldTCExpenseCodeID = value.fldTCExpenseCodeID
                Else
                    Me._fldTCExpenseCodeID = CType(Nothing, System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("valTblTimeCardExpenseCode")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblTimeCardExpense.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
