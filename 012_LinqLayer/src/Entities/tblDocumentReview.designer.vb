Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblDocumentReviews. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblDocumentReviews")>  _
Partial Public Class tblDocumentReview
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldDocumentReviewID As Integer
    
    Private _ActualDollars As System.Nullable(Of Double)
    
    Private _ActualHours As System.Nullable(Of Double)
    
    Private _BudgetDollars As System.Nullable(Of Double)
    
    Private _BudgetHours As System.Nullable(Of Double)
    
    Private _fldActivityListOn As System.Nullable(Of Boolean)
    
    Private _fldActivityListUnit As System.Nullable(Of Integer)
    
    Private _fldActivityListValue As System.Nullable(Of Integer)
    
    Private _fldCompleted As System.Nullable(Of Boolean)
    
    Private _fldDate As System.Nullable(Of Date)
    
    Private _fldDocumentID As System.Nullable(Of Integer)
    
    Private _fldEmployeeID As System.Nullable(Of Integer)
    
    Private _fldFrom As String
    
    Private _fldNotes As String
    
    Private _fldPopupOn As System.Nullable(Of Boolean)
    
    Private _fldPopupUnit As System.Nullable(Of Integer)
    
    Private _fldPopupValue As System.Nullable(Of Integer)
    
    Private _fldPriority As System.Nullable(Of Integer)
    
    Private _fldSentToTimeCard As System.Nullable(Of Boolean)
    
    Private _fldSubject As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDocumentReviewID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDocumentReviewID() As Integer
        Get
            Return Me._fldDocumentReviewID
        End Get
        Set
            If ((Me._fldDocumentReviewID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldDocumentReviewID = value
                Me.SendPropertyChanged("fldDocumentReviewID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActualDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ActualDollars() As System.Nullable(Of Double)
        Get
            Return Me._ActualDollars
        End Get
        Set
            If (Me._ActualDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ActualDollars = value
                Me.SendPropertyChanged("ActualDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActualHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ActualHours() As System.Nullable(Of Double)
        Get
            Return Me._ActualHours
        End Get
        Set
            If (Me._ActualHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ActualHours = value
                Me.SendPropertyChanged("ActualHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetDollars", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetDollars() As System.Nullable(Of Double)
        Get
            Return Me._BudgetDollars
        End Get
        Set
            If (Me._BudgetDollars.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetDollars = value
                Me.SendPropertyChanged("BudgetDollars")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BudgetHours", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property BudgetHours() As System.Nullable(Of Double)
        Get
            Return Me._BudgetHours
        End Get
        Set
            If (Me._BudgetHours.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._BudgetHours = value
                Me.SendPropertyChanged("BudgetHours")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldActivityListOn
        End Get
        Set
            If (Me._fldActivityListOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListOn = value
                Me.SendPropertyChanged("fldActivityListOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityListUnit
        End Get
        Set
            If (Me._fldActivityListUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListUnit = value
                Me.SendPropertyChanged("fldActivityListUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldActivityListValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldActivityListValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldActivityListValue
        End Get
        Set
            If (Me._fldActivityListValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldActivityListValue = value
                Me.SendPropertyChanged("fldActivityListValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCompleted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCompleted() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCompleted
        End Get
        Set
            If (Me._fldCompleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCompleted = value
                Me.SendPropertyChanged("fldCompleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldDate() As System.Nullable(Of Date)
        Get
            Return Me._fldDate
        End Get
        Set
            If (Me._fldDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldDate = value
                Me.SendPropertyChanged("fldDate")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldFrom", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldFrom() As String
        Get
            Return Me._fldFrom
        End Get
        Set
            If (String.Equals(Me._fldFrom, value) = false) Then
                Me.SendPropertyChanging
                Me._fldFrom = value
                Me.SendPropertyChanged("fldFrom")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldNotes", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldNotes() As String
        Get
            Return Me._fldNotes
        End Get
        Set
            If (String.Equals(Me._fldNotes, value) = false) Then
                Me.SendPropertyChanging
                Me._fldNotes = value
                Me.SendPropertyChanged("fldNotes")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupOn", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupOn() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPopupOn
        End Get
        Set
            If (Me._fldPopupOn.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupOn = value
                Me.SendPropertyChanged("fldPopupOn")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupUnit", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupUnit() As System.Nullable(Of Integer)
        Get
            Return Me._fldPopupUnit
        End Get
        Set
            If (Me._fldPopupUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupUnit = value
                Me.SendPropertyChanged("fldPopupUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPopupValue", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPopupValue() As System.Nullable(Of Integer)
        Get
            Return Me._fldPopupValue
        End Get
        Set
            If (Me._fldPopupValue.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPopupValue = value
                Me.SendPropertyChanged("fldPopupValue")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPriority", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPriority() As System.Nullable(Of Integer)
        Get
            Return Me._fldPriority
        End Get
        Set
            If (Me._fldPriority.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPriority = value
                Me.SendPropertyChanged("fldPriority")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSentToTimeCard", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSentToTimeCard() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSentToTimeCard
        End Get
        Set
            If (Me._fldSentToTimeCard.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSentToTimeCard = value
                Me.SendPropertyChanged("fldSentToTimeCard")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSubject", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSubject() As String
        Get
            Return Me._fldSubject
        End Get
        Set
            If (String.Equals(Me._fldSubject, value) = false) Then
                Me.SendPropertyChanging
                Me._fldSubject = value
                Me.SendPropertyChanged("fldSubject")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblDocumentReview.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
