Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.tblRetainerRequest. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.tblRetainerRequest")>  _
Partial Public Class tblRetainerRequest
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _Amount As System.Nullable(Of Double)
    
    Private _ContactID As System.Nullable(Of Integer)
    
    Private _Description As String
    
    Private _PayNowExpiryDate As System.Nullable(Of Date)
    
    Private _PayNowIsCanceled As System.Nullable(Of Boolean)
    
    Private _PayNowIsPaid As System.Nullable(Of Boolean)
    
    Private _PayNowIssueDate As System.Nullable(Of Date)
    
    Private _PayNowLastSent As System.Nullable(Of Date)
    
    Private _PayNowLink As String
    
    Private _PayNowPaymentDate As System.Nullable(Of Date)
    
    Private _PayNowSurchargeApplied As System.Nullable(Of Boolean)
    
    Private _PayNowToken As String
    
    Private _PaymentID As System.Nullable(Of Integer)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Amount", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Amount() As System.Nullable(Of Double)
        Get
            Return Me._Amount
        End Get
        Set
            If (Me._Amount.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Amount = value
                Me.SendPropertyChanged("Amount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ContactID() As System.Nullable(Of Integer)
        Get
            Return Me._ContactID
        End Get
        Set
            If (Me._ContactID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ContactID = value
                Me.SendPropertyChanged("ContactID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Description", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Description() As String
        Get
            Return Me._Description
        End Get
        Set
            If (String.Equals(Me._Description, value) = false) Then
                Me.SendPropertyChanging
                Me._Description = value
                Me.SendPropertyChanged("Description")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowExpiryDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowExpiryDate() As System.Nullable(Of Date)
        Get
            Return Me._PayNowExpiryDate
        End Get
        Set
            If (Me._PayNowExpiryDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowExpiryDate = value
                Me.SendPropertyChanged("PayNowExpiryDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowIsCanceled", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowIsCanceled() As System.Nullable(Of Boolean)
        Get
            Return Me._PayNowIsCanceled
        End Get
        Set
            If (Me._PayNowIsCanceled.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowIsCanceled = value
                Me.SendPropertyChanged("PayNowIsCanceled")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowIsPaid", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowIsPaid() As System.Nullable(Of Boolean)
        Get
            Return Me._PayNowIsPaid
        End Get
        Set
            If (Me._PayNowIsPaid.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowIsPaid = value
                Me.SendPropertyChanged("PayNowIsPaid")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowIssueDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowIssueDate() As System.Nullable(Of Date)
        Get
            Return Me._PayNowIssueDate
        End Get
        Set
            If (Me._PayNowIssueDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowIssueDate = value
                Me.SendPropertyChanged("PayNowIssueDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowLastSent", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowLastSent() As System.Nullable(Of Date)
        Get
            Return Me._PayNowLastSent
        End Get
        Set
            If (Me._PayNowLastSent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowLastSent = value
                Me.SendPropertyChanged("PayNowLastSent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowLink", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowLink() As String
        Get
            Return Me._PayNowLink
        End Get
        Set
            If (String.Equals(Me._PayNowLink, value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowLink = value
                Me.SendPropertyChanged("PayNowLink")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowPaymentDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowPaymentDate() As System.Nullable(Of Date)
        Get
            Return Me._PayNowPaymentDate
        End Get
        Set
            If (Me._PayNowPaymentDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowPaymentDate = value
                Me.SendPropertyChanged("PayNowPaymentDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowSurchargeApplied", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowSurchargeApplied() As System.Nullable(Of Boolean)
        Get
            Return Me._PayNowSurchargeApplied
        End Get
        Set
            If (Me._PayNowSurchargeApplied.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowSurchargeApplied = value
                Me.SendPropertyChanged("PayNowSurchargeApplied")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PayNowToken", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PayNowToken() As String
        Get
            Return Me._PayNowToken
        End Get
        Set
            If (String.Equals(Me._PayNowToken, value) = false) Then
                Me.SendPropertyChanging
                Me._PayNowToken = value
                Me.SendPropertyChanged("PayNowToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PaymentID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PaymentID() As System.Nullable(Of Integer)
        Get
            Return Me._PaymentID
        End Get
        Set
            If (Me._PaymentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PaymentID = value
                Me.SendPropertyChanged("PaymentID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, tblRetainerRequest.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
