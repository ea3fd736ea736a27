Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblTimeCard. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblTimeCard")>  _
Partial Public Class tblTimeCard
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldTimeCardID As Integer
    
    Private _ApportionedDiscount As System.Nullable(Of Double)
    
    Private _LineItemID As System.Nullable(Of Integer)
    
    Private _OverrideDollars As System.Nullable(Of Double)
    
    Private _OverrideHrs As System.Nullable(Of Double)
    
    Private _TimeCardActualTime As System.Nullable(Of Double)
    
    Private _fldCreatedBy As System.Nullable(Of Integer)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldEventStatusID As System.Nullable(Of Integer)
    
    Private _fldModifiedBy As System.Nullable(Of Integer)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldOverRideDate As System.Nullable(Of Date)
    
    Private _fldProjectStatusID As System.Nullable(Of Integer)
    
    Private _fldStatusID As System.Nullable(Of Integer)
    
    Private _fldTimeCardBillable As System.Nullable(Of Boolean)
    
    Private _fldTimeCardBillableRate As System.Nullable(Of Double)
    
    Private _fldTimeCardBillableTime As System.Nullable(Of Double)
    
    Private _fldTimeCardContactID As System.Nullable(Of Integer)
    
    Private _fldTimeCardDate As System.Nullable(Of Date)
    
    Private _fldTimeCardEmployeeID As System.Nullable(Of Integer)
    
    Private _fldTimeCardEndTime As System.Nullable(Of Date)
    
    Private _fldTimeCardExpense As System.Nullable(Of Boolean)
    
    Private _fldTimeCardInvoiceCodeID As System.Nullable(Of Integer)
    
    Private _fldTimeCardInvoiceID As System.Nullable(Of Integer)
    
    Private _fldTimeCardInvoiced As System.Nullable(Of Boolean)
    
    Private _fldTimeCardMarkUpDollars As System.Nullable(Of Double)
    
    Private _fldTimeCardMarkUpHrs As System.Nullable(Of Double)
    
    Private _fldTimeCardMileage As System.Nullable(Of Boolean)
    
    Private _fldTimeCardNote As String
    
    Private _fldTimeCardPayPeriod As System.Nullable(Of Date)
    
    Private _fldTimeCardProjectID As System.Nullable(Of Integer)
    
    Private _fldTimeCardSource As System.Nullable(Of Integer)
    
    Private _fldTimeCardSourceID As System.Nullable(Of Integer)
    
    Private _fldTimeCardStaffCost As System.Nullable(Of Double)
    
    Private _fldTimeCardStaffRate As System.Nullable(Of Double)
    
    Private _fldTimeCardStartTime As System.Nullable(Of Date)
    
    Private _fldTimeCardTotalTime As System.Nullable(Of Double)
    
    Private _fldTimeCardWorkCodeID As System.Nullable(Of Integer)
    
    Private _qbEditSequence As String
    
    Private _qbTxnID As String
    
    Private _qbTxnNumber As System.Nullable(Of Integer)
    
    Private _tblInvoice As System.Data.Linq.EntityRef(Of tblInvoice)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardID() As Integer
        Get
            Return Me._fldTimeCardID
        End Get
        Set
            If ((Me._fldTimeCardID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardID = value
                Me.SendPropertyChanged("fldTimeCardID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ApportionedDiscount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ApportionedDiscount() As System.Nullable(Of Double)
        Get
            Return Me._ApportionedDiscount
        End Get
        Set
            If (Me._ApportionedDiscount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ApportionedDiscount = value
                Me.SendPropertyChanged("ApportionedDiscount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LineItemID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property LineItemID() As System.Nullable(Of Integer)
        Get
            Return Me._LineItemID
        End Get
        Set
            If (Me._LineItemID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._LineItemID = value
                Me.SendPropertyChanged("LineItemID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OverrideDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property OverrideDollars() As System.Nullable(Of Double)
        Get
            Return Me._OverrideDollars
        End Get
        Set
            If (Me._OverrideDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OverrideDollars = value
                Me.SendPropertyChanged("OverrideDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OverrideHrs", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property OverrideHrs() As System.Nullable(Of Double)
        Get
            Return Me._OverrideHrs
        End Get
        Set
            If (Me._OverrideHrs.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OverrideHrs = value
                Me.SendPropertyChanged("OverrideHrs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TimeCardActualTime", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TimeCardActualTime() As System.Nullable(Of Double)
        Get
            Return Me._TimeCardActualTime
        End Get
        Set
            If (Me._TimeCardActualTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TimeCardActualTime = value
                Me.SendPropertyChanged("TimeCardActualTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldCreatedBy
        End Get
        Set
            If (Me._fldCreatedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedBy = value
                Me.SendPropertyChanged("fldCreatedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCreatedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldCreatedDate
        End Get
        Set
            If (Me._fldCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCreatedDate = value
                Me.SendPropertyChanged("fldCreatedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldEventStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldEventStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldEventStatusID
        End Get
        Set
            If (Me._fldEventStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldEventStatusID = value
                Me.SendPropertyChanged("fldEventStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedBy", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedBy() As System.Nullable(Of Integer)
        Get
            Return Me._fldModifiedBy
        End Get
        Set
            If (Me._fldModifiedBy.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedBy = value
                Me.SendPropertyChanged("fldModifiedBy")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldModifiedDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldModifiedDate() As System.Nullable(Of Date)
        Get
            Return Me._fldModifiedDate
        End Get
        Set
            If (Me._fldModifiedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldModifiedDate = value
                Me.SendPropertyChanged("fldModifiedDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldOverRideDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldOverRideDate() As System.Nullable(Of Date)
        Get
            Return Me._fldOverRideDate
        End Get
        Set
            If (Me._fldOverRideDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldOverRideDate = value
                Me.SendPropertyChanged("fldOverRideDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldProjectStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldProjectStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldProjectStatusID
        End Get
        Set
            If (Me._fldProjectStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldProjectStatusID = value
                Me.SendPropertyChanged("fldProjectStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldStatusID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldStatusID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStatusID
        End Get
        Set
            If (Me._fldStatusID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldStatusID = value
                Me.SendPropertyChanged("fldStatusID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardBillable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardBillable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardBillable
        End Get
        Set
            If (Me._fldTimeCardBillable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardBillable = value
                Me.SendPropertyChanged("fldTimeCardBillable")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardBillableRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardBillableRate() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardBillableRate
        End Get
        Set
            If (Me._fldTimeCardBillableRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardBillableRate = value
                Me.SendPropertyChanged("fldTimeCardBillableRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardBillableTime", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardBillableTime() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardBillableTime
        End Get
        Set
            If (Me._fldTimeCardBillableTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardBillableTime = value
                Me.SendPropertyChanged("fldTimeCardBillableTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardContactID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardContactID
        End Get
        Set
            If (Me._fldTimeCardContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardContactID = value
                Me.SendPropertyChanged("fldTimeCardContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardDate() As System.Nullable(Of Date)
        Get
            Return Me._fldTimeCardDate
        End Get
        Set
            If (Me._fldTimeCardDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardDate = value
                Me.SendPropertyChanged("fldTimeCardDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardEmployeeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardEmployeeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardEmployeeID
        End Get
        Set
            If (Me._fldTimeCardEmployeeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardEmployeeID = value
                Me.SendPropertyChanged("fldTimeCardEmployeeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardEndTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardEndTime() As System.Nullable(Of Date)
        Get
            Return Me._fldTimeCardEndTime
        End Get
        Set
            If (Me._fldTimeCardEndTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardEndTime = value
                Me.SendPropertyChanged("fldTimeCardEndTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardExpense", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardExpense() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardExpense
        End Get
        Set
            If (Me._fldTimeCardExpense.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardExpense = value
                Me.SendPropertyChanged("fldTimeCardExpense")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardInvoiceCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardInvoiceCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardInvoiceCodeID
        End Get
        Set
            If (Me._fldTimeCardInvoiceCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardInvoiceCodeID = value
                Me.SendPropertyChanged("fldTimeCardInvoiceCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardInvoiceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardInvoiceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardInvoiceID
        End Get
        Set
            If (Me._fldTimeCardInvoiceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardInvoiceID = value
                Me.SendPropertyChanged("fldTimeCardInvoiceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardInvoiced", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardInvoiced() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardInvoiced
        End Get
        Set
            If (Me._fldTimeCardInvoiced.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardInvoiced = value
                Me.SendPropertyChanged("fldTimeCardInvoiced")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardMarkUpDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardMarkUpDollars() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardMarkUpDollars
        End Get
        Set
            If (Me._fldTimeCardMarkUpDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardMarkUpDollars = value
                Me.SendPropertyChanged("fldTimeCardMarkUpDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardMarkUpHrs", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardMarkUpHrs() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardMarkUpHrs
        End Get
        Set
            If (Me._fldTimeCardMarkUpHrs.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardMarkUpHrs = value
                Me.SendPropertyChanged("fldTimeCardMarkUpHrs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardMileage", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardMileage() As System.Nullable(Of Boolean)
        Get
            Return Me._fldTimeCardMileage
        End Get
        Set
            If (Me._fldTimeCardMileage.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardMileage = value
                Me.SendPropertyChanged("fldTimeCardMileage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardNote", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardNote() As String
        Get
            Return Me._fldTimeCardNote
        End Get
        Set
            If (String.Equals(Me._fldTimeCardNote, value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardNote = value
                Me.SendPropertyChanged("fldTimeCardNote")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardPayPeriod", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardPayPeriod() As System.Nullable(Of Date)
        Get
            Return Me._fldTimeCardPayPeriod
        End Get
        Set
            If (Me._fldTimeCardPayPeriod.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardPayPeriod = value
                Me.SendPropertyChanged("fldTimeCardPayPeriod")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardProjectID
        End Get
        Set
            If (Me._fldTimeCardProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardProjectID = value
                Me.SendPropertyChanged("fldTimeCardProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSource", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSource() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardSource
        End Get
        Set
            If (Me._fldTimeCardSource.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSource = value
                Me.SendPropertyChanged("fldTimeCardSource")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardSourceID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardSourceID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardSourceID
        End Get
        Set
            If (Me._fldTimeCardSourceID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardSourceID = value
                Me.SendPropertyChanged("fldTimeCardSourceID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardStaffCost", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardStaffCost() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardStaffCost
        End Get
        Set
            If (Me._fldTimeCardStaffCost.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardStaffCost = value
                Me.SendPropertyChanged("fldTimeCardStaffCost")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardStaffRate", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardStaffRate() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardStaffRate
        End Get
        Set
            If (Me._fldTimeCardStaffRate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardStaffRate = value
                Me.SendPropertyChanged("fldTimeCardStaffRate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardStartTime", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardStartTime() As System.Nullable(Of Date)
        Get
            Return Me._fldTimeCardStartTime
        End Get
        Set
            If (Me._fldTimeCardStartTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardStartTime = value
                Me.SendPropertyChanged("fldTimeCardStartTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardTotalTime", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardTotalTime() As System.Nullable(Of Double)
        Get
            Return Me._fldTimeCardTotalTime
        End Get
        Set
            If (Me._fldTimeCardTotalTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardTotalTime = value
                Me.SendPropertyChanged("fldTimeCardTotalTime")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldTimeCardWorkCodeID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldTimeCardWorkCodeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldTimeCardWorkCodeID
        End Get
        Set
            If (Me._fldTimeCardWorkCodeID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldTimeCardWorkCodeID = value
                Me.SendPropertyChanged("fldTimeCardWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qbEditSequence", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property qbEditSequence() As String
        Get
            Return Me._qbEditSequence
        End Get
        Set
            If (String.Equals(Me._qbEditSequence, value) = false) Then
                Me.SendPropertyChanging
                Me._qbEditSequence = value
                Me.SendPropertyChanged("qbEditSequence")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qbTxnID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property qbTxnID() As String
        Get
            Return Me._qbTxnID
        End Get
        Set
            If (String.Equals(Me._qbTxnID, value) = false) Then
                Me.SendPropertyChanging
                Me._qbTxnID = value
                Me.SendPropertyChanged("qbTxnID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qbTxnNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property qbTxnNumber() As System.Nullable(Of Integer)
        Get
            Return Me._qbTxnNumber
        End Get
        Set
            If (Me._qbTxnNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._qbTxnNumber = value
                Me.SendPropertyChanged("qbTxnNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="tblInvoice_tblTimeCard", Storage:="_tblInvoice", ThisKey:="fldTimeCardInvoiceID", OtherKey:="fldInvoiceID", IsForeignKey:=true)>  _
    Public ReadOnly Property tblInvoice() As tblInvoice
        Get
            Return Me._tblInvoice.Entity
        End Get
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblTimeCard.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
