Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions



<Table(Name:="dbo.valTblFileType")>  _
Partial Public Class valTblFileType
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _fldFileTypeID As Integer
	
	Private _fldFileTypeDescription As String
	
	Private _fldCurrent As System.Nullable(Of Boolean)
	
	Private _fldFileTypeNumber As System.Nullable(Of Integer)
	
	Private _fldDocumentArchiveMonthInterval As System.Nullable(Of Integer)
	
	Private _fldDocumentArchiveYearInterval As System.Nullable(Of Integer)
	
	Private _SortOrder As System.Nullable(Of Double)
	
	Private _NumberSortOrder As System.Nullable(Of Double)
	
	Private _IsPrivate As System.Nullable(Of Boolean)
	
	Private _PrivateList As String
	
	Private _PortalID As System.Nullable(Of Integer)
	
	Private _tblDocuments As EntitySet(Of tblDocument)
	
	Private _DocAccessRelations As EntitySet(Of DocAccessRelation)
	
	#Region "Extensibility Method Definitions"
	Partial Private Sub OnCreated()
	End Sub
	#End Region
	
	Public Sub New()
		MyBase.New
		Me._tblDocuments = New EntitySet(Of tblDocument)(AddressOf Me.attach_tblDocuments, AddressOf Me.detach_tblDocuments)
		Me._DocAccessRelations = New EntitySet(Of DocAccessRelation)(AddressOf Me.attach_DocAccessRelations, AddressOf Me.detach_DocAccessRelations)
		OnCreated
	End Sub
	
	<Column(Storage:="_fldFileTypeID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true, UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldFileTypeID() As Integer
		Get
			Return Me._fldFileTypeID
		End Get
		Set
			If ((Me._fldFileTypeID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._fldFileTypeID = value
				Me.SendPropertyChanged("fldFileTypeID")
			End If
		End Set
	End Property
	
	<Column(Storage:="_fldFileTypeDescription", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldFileTypeDescription() As String
		Get
			Return Me._fldFileTypeDescription
		End Get
		Set
			If (String.Equals(Me._fldFileTypeDescription, value) = false) Then
				Me.SendPropertyChanging
				Me._fldFileTypeDescription = value
				Me.SendPropertyChanged("fldFileTypeDescription")
			End If
		End Set
	End Property
	
	<Column(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Column(Storage:="_fldFileTypeNumber", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldFileTypeNumber() As System.Nullable(Of Integer)
		Get
			Return Me._fldFileTypeNumber
		End Get
		Set
			If (Me._fldFileTypeNumber.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldFileTypeNumber = value
				Me.SendPropertyChanged("fldFileTypeNumber")
			End If
		End Set
	End Property
	
	<Column(Storage:="_fldDocumentArchiveMonthInterval", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDocumentArchiveMonthInterval() As System.Nullable(Of Integer)
		Get
			Return Me._fldDocumentArchiveMonthInterval
		End Get
		Set
			If (Me._fldDocumentArchiveMonthInterval.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldDocumentArchiveMonthInterval = value
				Me.SendPropertyChanged("fldDocumentArchiveMonthInterval")
			End If
		End Set
	End Property
	
	<Column(Storage:="_fldDocumentArchiveYearInterval", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property fldDocumentArchiveYearInterval() As System.Nullable(Of Integer)
		Get
			Return Me._fldDocumentArchiveYearInterval
		End Get
		Set
			If (Me._fldDocumentArchiveYearInterval.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._fldDocumentArchiveYearInterval = value
				Me.SendPropertyChanged("fldDocumentArchiveYearInterval")
			End If
		End Set
	End Property
	
	<Column(Storage:="_SortOrder", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property SortOrder() As System.Nullable(Of Double)
		Get
			Return Me._SortOrder
		End Get
		Set
			If (Me._SortOrder.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._SortOrder = value
				Me.SendPropertyChanged("SortOrder")
			End If
		End Set
	End Property
	
	<Column(Storage:="_NumberSortOrder", DbType:="Float", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property NumberSortOrder() As System.Nullable(Of Double)
		Get
			Return Me._NumberSortOrder
		End Get
		Set
			If (Me._NumberSortOrder.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._NumberSortOrder = value
				Me.SendPropertyChanged("NumberSortOrder")
			End If
		End Set
	End Property
	
	<Column(Storage:="_IsPrivate", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property IsPrivate() As System.Nullable(Of Boolean)
		Get
			Return Me._IsPrivate
		End Get
		Set
			If (Me._IsPrivate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IsPrivate = value
				Me.SendPropertyChanged("IsPrivate")
			End If
		End Set
	End Property
	
	<Column(Storage:="_PrivateList", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property PrivateList() As String
		Get
			Return Me._PrivateList
		End Get
		Set
			If (String.Equals(Me._PrivateList, value) = false) Then
				Me.SendPropertyChanging
				Me._PrivateList = value
				Me.SendPropertyChanged("PrivateList")
			End If
		End Set
	End Property
	
	<Column(Storage:="_PortalID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>  _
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
	
	<Association(Name:="valTblFileType_tblDocument", Storage:="_tblDocuments", ThisKey:="fldFileTypeID", OtherKey:="fldDocumentFileTypeID")>  _
	Public Property tblDocuments() As EntitySet(Of tblDocument)
		Get
			Return Me._tblDocuments
		End Get
		Set
			Me._tblDocuments.Assign(value)
		End Set
	End Property
	
	<Association(Name:="valTblFileType_DocAccessRelation", Storage:="_DocAccessRelations", ThisKey:="fldFileTypeID", OtherKey:="ObjectID")>  _
	Public Property DocAccessRelations() As EntitySet(Of DocAccessRelation)
		Get
			Return Me._DocAccessRelations
		End Get
		Set
			Me._DocAccessRelations.Assign(value)
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
	
	Private Sub attach_tblDocuments(ByVal entity As tblDocument)
		Me.SendPropertyChanging
		entity.valTblFileType = Me
	End Sub
	
	Private Sub detach_tblDocuments(ByVal entity As tblDocument)
		Me.SendPropertyChanging
		entity.valTblFileType = Nothing
	End Sub
	
	Private Sub attach_DocAccessRelations(ByVal entity As DocAccessRelation)
		Me.SendPropertyChanging
		entity.valTblFileType = Me
	End Sub
	
	Private Sub detach_DocAccessRelations(ByVal entity As DocAccessRelation)
		Me.SendPropertyChanging
		entity.valTblFileType = Nothing
	End Sub
End Class

<Table(Name:="dbo.valTblTimeCardExpenseCode")> _
Partial Public Class valTblTimeCardExpenseCode
    Implements INotifyPropertyChanging, INotifyPropertyChanged

       Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

       Private _fldTCExpenseCodeID As Integer

       Private _fldTCExpenseCodeDesc As String

       Private _fldTCExpenseCodeCostPerUnit As System.Nullable(Of Decimal)

       Private _fldCurrent As System.Nullable(Of Boolean)

       Private _fldQBDescription As String

       Private _fldQBLiabilityAccountDesc As String

       Private _fldQBLiabilityAccount As String

       Private _fldQBExpenseAccountDesc As String

       Private _fldQBExpenseAccount As String

       Private _fldQBListID As String

       Private _fldQBErrorDescription As String

       Private _fldQBEditSequence As String

       Private _QBOId As String

       Private _QBOSyncToken As String

       Private _QBOExpenseAccount As String

       Private _QBOLiabilityAccount As String

       Private _tblTimeCardExpenses As EntitySet(Of tblTimeCardExpense)

       #Region "Extensibility Method Definitions"
       Partial Private Sub OnCreated()
       End Sub
       #End Region

       Public Sub New()
           MyBase.New()
           Me._tblTimeCardExpenses = New EntitySet(Of tblTimeCardExpense)(AddressOf Me.attach_tblTimeCardExpenses, AddressOf Me.detach_tblTimeCardExpenses)
           OnCreated()
       End Sub

       <Column(Storage:="_fldTCExpenseCodeID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
       Public Property fldTCExpenseCodeID() As Integer
           Get
               Return Me._fldTCExpenseCodeID
           End Get
           Set(ByVal value As Integer)
               If ((Me._fldTCExpenseCodeID = value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldTCExpenseCodeID = value
                   Me.SendPropertyChanged("fldTCExpenseCodeID")
               End If
           End Set
       End Property

       <Column(Storage:="_fldTCExpenseCodeDesc", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldTCExpenseCodeDesc() As String
           Get
               Return Me._fldTCExpenseCodeDesc
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldTCExpenseCodeDesc, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldTCExpenseCodeDesc = value
                   Me.SendPropertyChanged("fldTCExpenseCodeDesc")
               End If
           End Set
       End Property

       <Column(Storage:="_fldTCExpenseCodeCostPerUnit", DbType:="Money", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldTCExpenseCodeCostPerUnit() As System.Nullable(Of Decimal)
           Get
               Return Me._fldTCExpenseCodeCostPerUnit
           End Get
           Set(ByVal value As System.Nullable(Of Decimal))
               If (Me._fldTCExpenseCodeCostPerUnit.Equals(value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldTCExpenseCodeCostPerUnit = value
                   Me.SendPropertyChanged("fldTCExpenseCodeCostPerUnit")
               End If
           End Set
       End Property

       <Column(Storage:="_fldCurrent", DbType:="Bit", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldCurrent() As System.Nullable(Of Boolean)
           Get
               Return Me._fldCurrent
           End Get
           Set(ByVal value As System.Nullable(Of Boolean))
               If (Me._fldCurrent.Equals(value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldCurrent = value
                   Me.SendPropertyChanged("fldCurrent")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBDescription", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBDescription() As String
           Get
               Return Me._fldQBDescription
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBDescription, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBDescription = value
                   Me.SendPropertyChanged("fldQBDescription")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBLiabilityAccountDesc", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBLiabilityAccountDesc() As String
           Get
               Return Me._fldQBLiabilityAccountDesc
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBLiabilityAccountDesc, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBLiabilityAccountDesc = value
                   Me.SendPropertyChanged("fldQBLiabilityAccountDesc")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBLiabilityAccount", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBLiabilityAccount() As String
           Get
               Return Me._fldQBLiabilityAccount
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBLiabilityAccount, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBLiabilityAccount = value
                   Me.SendPropertyChanged("fldQBLiabilityAccount")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBExpenseAccountDesc", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBExpenseAccountDesc() As String
           Get
               Return Me._fldQBExpenseAccountDesc
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBExpenseAccountDesc, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBExpenseAccountDesc = value
                   Me.SendPropertyChanged("fldQBExpenseAccountDesc")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBExpenseAccount", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBExpenseAccount() As String
           Get
               Return Me._fldQBExpenseAccount
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBExpenseAccount, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBExpenseAccount = value
                   Me.SendPropertyChanged("fldQBExpenseAccount")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBListID", DbType:="NVarChar(50)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBListID() As String
           Get
               Return Me._fldQBListID
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBListID, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBListID = value
                   Me.SendPropertyChanged("fldQBListID")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBErrorDescription", DbType:="NVarChar(255)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBErrorDescription() As String
           Get
               Return Me._fldQBErrorDescription
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBErrorDescription, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBErrorDescription = value
                   Me.SendPropertyChanged("fldQBErrorDescription")
               End If
           End Set
       End Property

       <Column(Storage:="_fldQBEditSequence", DbType:="NVarChar(100)", UpdateCheck:=UpdateCheck.Never)>
       Public Property fldQBEditSequence() As String
           Get
               Return Me._fldQBEditSequence
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._fldQBEditSequence, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._fldQBEditSequence = value
                   Me.SendPropertyChanged("fldQBEditSequence")
               End If
           End Set
       End Property

       <Column(Storage:="_QBOId", DbType:="nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>
       Public Property QBOId() As String
           Get
               Return Me._QBOId
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._QBOId, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._QBOId = value
                   Me.SendPropertyChanged("QBOId")
               End If
           End Set
       End Property

       <Column(Storage:="_QBOSyncToken", DbType:="nvarchar(100)", UpdateCheck:=UpdateCheck.Never)>
       Public Property QBOSyncToken() As String
           Get
               Return Me._QBOSyncToken
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._QBOSyncToken, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._QBOSyncToken = value
                   Me.SendPropertyChanged("QBOSyncToken")
               End If
           End Set
       End Property

       <Column(Storage:="_QBOExpenseAccount", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
       Public Property QBOExpenseAccount() As String
           Get
               Return Me._QBOExpenseAccount
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._QBOExpenseAccount, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._QBOExpenseAccount = value
                   Me.SendPropertyChanged("QBOExpenseAccount")
               End If
           End Set
       End Property

       <Column(Storage:="_QBOLiabilityAccount", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
       Public Property QBOLiabilityAccount() As String
           Get
               Return Me._QBOLiabilityAccount
           End Get
           Set(ByVal value As String)
               If (String.Equals(Me._QBOLiabilityAccount, value) = False) Then
                   Me.SendPropertyChanging()
                   Me._QBOLiabilityAccount = value
                   Me.SendPropertyChanged("QBOLiabilityAccount")
               End If
           End Set
       End Property

       <Association(Name:="valTblTimeCardExpenseCode_tblTimeCardExpense", Storage:="_tblTimeCardExpenses", ThisKey:="fldTCExpenseCodeID", OtherKey:="fldTCExpenseCodeID")>
       Public Property tblTimeCardExpenses() As EntitySet(Of tblTimeCardExpense)
           Get
               Return Me._tblTimeCardExpenses
           End Get
           Set(ByVal value As EntitySet(Of tblTimeCardExpense))
               Me._tblTimeCardExpenses.Assign(value)
           End Set
       End Property

       Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

       Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

       Protected Overridable Sub SendPropertyChanging()
           If ((Me.PropertyChangingEvent Is Nothing) = False) Then
               RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
           End If
       End Sub

       Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
           If ((Me.PropertyChangedEvent Is Nothing) = False) Then
               RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
           End If
       End Sub

       Private Sub attach_tblTimeCardExpenses(ByVal entity As tblTimeCardExpense)
           Me.SendPropertyChanging()
           entity.valTblTimeCardExpenseCode = Me
       End Sub

       Private Sub detach_tblTimeCardExpenses(ByVal entity As tblTimeCardExpense)
           Me.SendPropertyChanging()
           entity.valTblTimeCardExpenseCode = Nothing
       End Sub
   End Class
