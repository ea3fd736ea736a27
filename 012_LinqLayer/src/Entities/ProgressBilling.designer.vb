Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.ProgressBilling. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProgressBilling")>  _
Partial Public Class ProgressBilling
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ProgressBillID As Integer
    
    Private _Amount As System.Nullable(Of Double)
    
    Private _Complete As System.Nullable(Of Boolean)
    
    Private _ContactID As System.Nullable(Of Integer)
    
    Private _Description As String
    
    Private _DoubleUnderlineGrandTotal As System.Nullable(Of Boolean)
    
    Private _EmailFormat As System.Nullable(Of Integer)
    
    Private _FontSize As System.Nullable(Of Integer)
    
    Private _FontType As String
    
    Private _PageMargin As System.Nullable(Of Integer)
    
    Private _PrintAccountNumber As System.Nullable(Of Boolean)
    
    Private _PrintOnLetterhead As System.Nullable(Of Boolean)
    
    Private _PrintProgressBillNumber As System.Nullable(Of Boolean)
    
    Private _PrintProgressBillTitle As System.Nullable(Of Boolean)
    
    Private _PrintRemittanceSlip As System.Nullable(Of Boolean)
    
    Private _PrintSeparatorLine As System.Nullable(Of Boolean)
    
    Private _ProgressBillDate As System.Nullable(Of Date)
    
    Private _ProgressBillHeading As String
    
    Private _ProgressBillNumber As System.Nullable(Of Integer)
    
    Private _ProjectID As System.Nullable(Of Integer)
    
    Private _RemittanceSlipLocation As System.Nullable(Of Integer)
    
    Private _ToBeEmailed As System.Nullable(Of Boolean)
    
    Private _ToBePrinted As System.Nullable(Of Boolean)
    
    Private _TopMargin As System.Nullable(Of Integer)
    
    Private _UnderlineTotals As System.Nullable(Of Boolean)
    
    Private _UseLetterheadGraphic As System.Nullable(Of Boolean)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillID() As Integer
        Get
            Return Me._ProgressBillID
        End Get
        Set
            If ((Me._ProgressBillID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillID = value
                Me.SendPropertyChanged("ProgressBillID")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Complete", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Complete() As System.Nullable(Of Boolean)
        Get
            Return Me._Complete
        End Get
        Set
            If (Me._Complete.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Complete = value
                Me.SendPropertyChanged("Complete")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DoubleUnderlineGrandTotal", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property DoubleUnderlineGrandTotal() As System.Nullable(Of Boolean)
        Get
            Return Me._DoubleUnderlineGrandTotal
        End Get
        Set
            If (Me._DoubleUnderlineGrandTotal.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DoubleUnderlineGrandTotal = value
                Me.SendPropertyChanged("DoubleUnderlineGrandTotal")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmailFormat", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property EmailFormat() As System.Nullable(Of Integer)
        Get
            Return Me._EmailFormat
        End Get
        Set
            If (Me._EmailFormat.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._EmailFormat = value
                Me.SendPropertyChanged("EmailFormat")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FontSize", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FontSize() As System.Nullable(Of Integer)
        Get
            Return Me._FontSize
        End Get
        Set
            If (Me._FontSize.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._FontSize = value
                Me.SendPropertyChanged("FontSize")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FontType", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property FontType() As String
        Get
            Return Me._FontType
        End Get
        Set
            If (String.Equals(Me._FontType, value) = false) Then
                Me.SendPropertyChanging
                Me._FontType = value
                Me.SendPropertyChanged("FontType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PageMargin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PageMargin() As System.Nullable(Of Integer)
        Get
            Return Me._PageMargin
        End Get
        Set
            If (Me._PageMargin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PageMargin = value
                Me.SendPropertyChanged("PageMargin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintAccountNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintAccountNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintAccountNumber
        End Get
        Set
            If (Me._PrintAccountNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintAccountNumber = value
                Me.SendPropertyChanged("PrintAccountNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintOnLetterhead", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintOnLetterhead() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintOnLetterhead
        End Get
        Set
            If (Me._PrintOnLetterhead.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintOnLetterhead = value
                Me.SendPropertyChanged("PrintOnLetterhead")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintProgressBillNumber", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintProgressBillNumber() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintProgressBillNumber
        End Get
        Set
            If (Me._PrintProgressBillNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintProgressBillNumber = value
                Me.SendPropertyChanged("PrintProgressBillNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintProgressBillTitle", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintProgressBillTitle() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintProgressBillTitle
        End Get
        Set
            If (Me._PrintProgressBillTitle.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintProgressBillTitle = value
                Me.SendPropertyChanged("PrintProgressBillTitle")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintRemittanceSlip", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintRemittanceSlip() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintRemittanceSlip
        End Get
        Set
            If (Me._PrintRemittanceSlip.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintRemittanceSlip = value
                Me.SendPropertyChanged("PrintRemittanceSlip")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrintSeparatorLine", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property PrintSeparatorLine() As System.Nullable(Of Boolean)
        Get
            Return Me._PrintSeparatorLine
        End Get
        Set
            If (Me._PrintSeparatorLine.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._PrintSeparatorLine = value
                Me.SendPropertyChanged("PrintSeparatorLine")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillDate", DbType:="DateTime", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillDate() As System.Nullable(Of Date)
        Get
            Return Me._ProgressBillDate
        End Get
        Set
            If (Me._ProgressBillDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillDate = value
                Me.SendPropertyChanged("ProgressBillDate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillHeading", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillHeading() As String
        Get
            Return Me._ProgressBillHeading
        End Get
        Set
            If (String.Equals(Me._ProgressBillHeading, value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillHeading = value
                Me.SendPropertyChanged("ProgressBillHeading")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProgressBillNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProgressBillNumber() As System.Nullable(Of Integer)
        Get
            Return Me._ProgressBillNumber
        End Get
        Set
            If (Me._ProgressBillNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProgressBillNumber = value
                Me.SendPropertyChanged("ProgressBillNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProjectID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ProjectID() As System.Nullable(Of Integer)
        Get
            Return Me._ProjectID
        End Get
        Set
            If (Me._ProjectID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ProjectID = value
                Me.SendPropertyChanged("ProjectID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RemittanceSlipLocation", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property RemittanceSlipLocation() As System.Nullable(Of Integer)
        Get
            Return Me._RemittanceSlipLocation
        End Get
        Set
            If (Me._RemittanceSlipLocation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RemittanceSlipLocation = value
                Me.SendPropertyChanged("RemittanceSlipLocation")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ToBeEmailed", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ToBeEmailed() As System.Nullable(Of Boolean)
        Get
            Return Me._ToBeEmailed
        End Get
        Set
            If (Me._ToBeEmailed.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ToBeEmailed = value
                Me.SendPropertyChanged("ToBeEmailed")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ToBePrinted", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property ToBePrinted() As System.Nullable(Of Boolean)
        Get
            Return Me._ToBePrinted
        End Get
        Set
            If (Me._ToBePrinted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ToBePrinted = value
                Me.SendPropertyChanged("ToBePrinted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TopMargin", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property TopMargin() As System.Nullable(Of Integer)
        Get
            Return Me._TopMargin
        End Get
        Set
            If (Me._TopMargin.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._TopMargin = value
                Me.SendPropertyChanged("TopMargin")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UnderlineTotals", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UnderlineTotals() As System.Nullable(Of Boolean)
        Get
            Return Me._UnderlineTotals
        End Get
        Set
            If (Me._UnderlineTotals.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UnderlineTotals = value
                Me.SendPropertyChanged("UnderlineTotals")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UseLetterheadGraphic", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property UseLetterheadGraphic() As System.Nullable(Of Boolean)
        Get
            Return Me._UseLetterheadGraphic
        End Get
        Set
            If (Me._UseLetterheadGraphic.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UseLetterheadGraphic = value
                Me.SendPropertyChanged("UseLetterheadGraphic")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanging(Me, ProgressBilling.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                        = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
