Option Strict On
Option Explicit On

''' <summary>
''' Row of dbo.valTblWorkCodes. Columns are the ones LinqLayer and the other parts read or write.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.valTblWorkCodes")>  _
Partial Public Class valTblWorkCode
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _fldWorkCodeID As Integer
    
    Private _fldARAccount As String
    
    Private _fldChargeClient As System.Nullable(Of Boolean)
    
    Private _fldCreatedDate As System.Nullable(Of Date)
    
    Private _fldCurrent As System.Nullable(Of Boolean)
    
    Private _fldIsTaxable As System.Nullable(Of Boolean)
    
    Private _fldModifiedDate As System.Nullable(Of Date)
    
    Private _fldPaidTimeOff As System.Nullable(Of Boolean)
    
    Private _fldPayStaff As System.Nullable(Of Boolean)
    
    Private _fldQBAccount As String
    
    Private _fldQBAccountDescription As String
    
    Private _fldQBCostAccount As String
    
    Private _fldQBCostAccountDescription As String
    
    Private _fldQBDescription As String
    
    Private _fldQBDirty As System.Nullable(Of Boolean)
    
    Private _fldQBEditSequence As String
    
    Private _fldQBErrorDescription As String
    
    Private _fldQBErrorNumber As System.Nullable(Of Integer)
    
    Private _fldQBListID As String
    
    Private _fldQuickBooksClassListID As String
    
    Private _fldSingleUnit As System.Nullable(Of Boolean)
    
    Private _fldSortOrder As System.Nullable(Of Double)
    
    Private _fldUnitID As System.Nullable(Of Integer)
    
    Private _fldUnitPrice As System.Nullable(Of Double)
    
    Private _fldWorkCodeDesc As String
    
    Private _fldWorkCodeLongDescription As String
    
    Private _fldWorkCodeNumeric As String
    
    Private _fldWorkCodeNumericSort As System.Nullable(Of Double)
    
    Private _qbHourlyListID As String
    
    Private _QBOExpenseAccount As String
    
    Private _QBOId As String
    
    Private _QBOIncomeAccount As String
    
    Private _QBOSyncToken As String
    
    Private _qbSalaryListID As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeID() As Integer
        Get
            Return Me._fldWorkCodeID
        End Get
        Set
            If ((Me._fldWorkCodeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeID = value
                Me.SendPropertyChanged("fldWorkCodeID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldARAccount", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldARAccount() As String
        Get
            Return Me._fldARAccount
        End Get
        Set
            If (String.Equals(Me._fldARAccount, value) = false) Then
                Me.SendPropertyChanging
                Me._fldARAccount = value
                Me.SendPropertyChanged("fldARAccount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldChargeClient", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldChargeClient() As System.Nullable(Of Boolean)
        Get
            Return Me._fldChargeClient
        End Get
        Set
            If (Me._fldChargeClient.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldChargeClient = value
                Me.SendPropertyChanged("fldChargeClient")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldCurrent() As System.Nullable(Of Boolean)
        Get
            Return Me._fldCurrent
        End Get
        Set
            If (Me._fldCurrent.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldCurrent = value
                Me.SendPropertyChanged("fldCurrent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldIsTaxable", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldIsTaxable() As System.Nullable(Of Boolean)
        Get
            Return Me._fldIsTaxable
        End Get
        Set
            If (Me._fldIsTaxable.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldIsTaxable = value
                Me.SendPropertyChanged("fldIsTaxable")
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPaidTimeOff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPaidTimeOff() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPaidTimeOff
        End Get
        Set
            If (Me._fldPaidTimeOff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPaidTimeOff = value
                Me.SendPropertyChanged("fldPaidTimeOff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldPayStaff", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldPayStaff() As System.Nullable(Of Boolean)
        Get
            Return Me._fldPayStaff
        End Get
        Set
            If (Me._fldPayStaff.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldPayStaff = value
                Me.SendPropertyChanged("fldPayStaff")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBAccount", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBAccount() As String
        Get
            Return Me._fldQBAccount
        End Get
        Set
            If (String.Equals(Me._fldQBAccount, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBAccount = value
                Me.SendPropertyChanged("fldQBAccount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBAccountDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBAccountDescription() As String
        Get
            Return Me._fldQBAccountDescription
        End Get
        Set
            If (String.Equals(Me._fldQBAccountDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBAccountDescription = value
                Me.SendPropertyChanged("fldQBAccountDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBCostAccount", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBCostAccount() As String
        Get
            Return Me._fldQBCostAccount
        End Get
        Set
            If (String.Equals(Me._fldQBCostAccount, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBCostAccount = value
                Me.SendPropertyChanged("fldQBCostAccount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBCostAccountDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBCostAccountDescription() As String
        Get
            Return Me._fldQBCostAccountDescription
        End Get
        Set
            If (String.Equals(Me._fldQBCostAccountDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBCostAccountDescription = value
                Me.SendPropertyChanged("fldQBCostAccountDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBDescription() As String
        Get
            Return Me._fldQBDescription
        End Get
        Set
            If (String.Equals(Me._fldQBDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBDescription = value
                Me.SendPropertyChanged("fldQBDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBDirty", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBDirty() As System.Nullable(Of Boolean)
        Get
            Return Me._fldQBDirty
        End Get
        Set
            If (Me._fldQBDirty.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBDirty = value
                Me.SendPropertyChanged("fldQBDirty")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBEditSequence", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBEditSequence() As String
        Get
            Return Me._fldQBEditSequence
        End Get
        Set
            If (String.Equals(Me._fldQBEditSequence, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBEditSequence = value
                Me.SendPropertyChanged("fldQBEditSequence")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBErrorDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBErrorDescription() As String
        Get
            Return Me._fldQBErrorDescription
        End Get
        Set
            If (String.Equals(Me._fldQBErrorDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBErrorDescription = value
                Me.SendPropertyChanged("fldQBErrorDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBErrorNumber", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBErrorNumber() As System.Nullable(Of Integer)
        Get
            Return Me._fldQBErrorNumber
        End Get
        Set
            If (Me._fldQBErrorNumber.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBErrorNumber = value
                Me.SendPropertyChanged("fldQBErrorNumber")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQBListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQBListID() As String
        Get
            Return Me._fldQBListID
        End Get
        Set
            If (String.Equals(Me._fldQBListID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQBListID = value
                Me.SendPropertyChanged("fldQBListID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldQuickBooksClassListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldQuickBooksClassListID() As String
        Get
            Return Me._fldQuickBooksClassListID
        End Get
        Set
            If (String.Equals(Me._fldQuickBooksClassListID, value) = false) Then
                Me.SendPropertyChanging
                Me._fldQuickBooksClassListID = value
                Me.SendPropertyChanged("fldQuickBooksClassListID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSingleUnit", DbType:="Bit", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSingleUnit() As System.Nullable(Of Boolean)
        Get
            Return Me._fldSingleUnit
        End Get
        Set
            If (Me._fldSingleUnit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSingleUnit = value
                Me.SendPropertyChanged("fldSingleUnit")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldSortOrder", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldSortOrder() As System.Nullable(Of Double)
        Get
            Return Me._fldSortOrder
        End Get
        Set
            If (Me._fldSortOrder.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldSortOrder = value
                Me.SendPropertyChanged("fldSortOrder")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUnitID", DbType:="Int", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUnitID() As System.Nullable(Of Integer)
        Get
            Return Me._fldUnitID
        End Get
        Set
            If (Me._fldUnitID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUnitID = value
                Me.SendPropertyChanged("fldUnitID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldUnitPrice", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldUnitPrice() As System.Nullable(Of Double)
        Get
            Return Me._fldUnitPrice
        End Get
        Set
            If (Me._fldUnitPrice.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldUnitPrice = value
                Me.SendPropertyChanged("fldUnitPrice")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeDesc", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeDesc() As String
        Get
            Return Me._fldWorkCodeDesc
        End Get
        Set
            If (String.Equals(Me._fldWorkCodeDesc, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeDesc = value
                Me.SendPropertyChanged("fldWorkCodeDesc")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeLongDescription", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeLongDescription() As String
        Get
            Return Me._fldWorkCodeLongDescription
        End Get
        Set
            If (String.Equals(Me._fldWorkCodeLongDescription, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeLongDescription = value
                Me.SendPropertyChanged("fldWorkCodeLongDescription")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeNumeric", DbType:="NVarChar(50)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeNumeric() As String
        Get
            Return Me._fldWorkCodeNumeric
        End Get
        Set
            If (String.Equals(Me._fldWorkCodeNumeric, value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeNumeric = value
                Me.SendPropertyChanged("fldWorkCodeNumeric")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fldWorkCodeNumericSort", DbType:="Float", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property fldWorkCodeNumericSort() As System.Nullable(Of Double)
        Get
            Return Me._fldWorkCodeNumericSort
        End Get
        Set
            If (Me._fldWorkCodeNumericSort.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._fldWorkCodeNumericSort = value
                Me.SendPropertyChanged("fldWorkCodeNumericSort")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qbHourlyListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property qbHourlyListID() As String
        Get
            Return Me._qbHourlyListID
        End Get
        Set
            If (String.Equals(Me._qbHourlyListID, value) = false) Then
                Me.SendPropertyChanging
                Me._qbHourlyListID = value
                Me.SendPropertyChanged("qbHourlyListID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOExpenseAccount", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOExpenseAccount() As String
        Get
            Return Me._QBOExpenseAccount
        End Get
        Set
            If (String.Equals(Me._QBOExpenseAccount, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOExpenseAccount = value
                Me.SendPropertyChanged("QBOExpenseAccount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOId", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOId() As String
        Get
            Return Me._QBOId
        End Get
        Set
            If (String.Equals(Me._QBOId, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOId = value
                Me.SendPropertyChanged("QBOId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOIncomeAccount", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOIncomeAccount() As String
        Get
            Return Me._QBOIncomeAccount
        End Get
        Set
            If (String.Equals(Me._QBOIncomeAccount, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOIncomeAccount = value
                Me.SendPropertyChanged("QBOIncomeAccount")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_QBOSyncToken", DbType:="NVarChar(MAX)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property QBOSyncToken() As String
        Get
            Return Me._QBOSyncToken
        End Get
        Set
            If (String.Equals(Me._QBOSyncToken, value) = false) Then
                Me.SendPropertyChanging
                Me._QBOSyncToken = value
                Me.SendPropertyChanged("QBOSyncToken")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_qbSalaryListID", DbType:="NVarChar(255)", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property qbSalaryListID() As String
        Get
            Return Me._qbSalaryListID
        End Get
        Set
            If (String.Equals(Me._qbSalaryListID, value) = false) Then
                Me.SendPropertyChanging
                Me._qbSalaryListID = value
                Me.SendPropertyChanged("qbSalaryListID")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, valTblWorkCode.emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
