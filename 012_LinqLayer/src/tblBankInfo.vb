' Maps rows of the BankInfo table to objects for LINQ to SQL. Each Column attribute points at a
' private storage field, so rows load without running the setters. Each setter stores a value only
' when it differs from the current one. It raises PropertyChanging before the store and
' PropertyChanged with the property name after it, so a DataContext tracking the object can keep
' original values and detect edits.
Imports System.ComponentModel
Imports System.Data.Linq.Mapping

''' <summary>
''' Name sets the database table, so the class name tblBankInfo is not used as the table name.
''' </summary>
<Table(Name:="BankInfo")> _
Public Class tblBankInfo
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    ''' <summary>
    ''' One shared, empty-named PropertyChanging argument is reused on every change. Handlers cannot
    ''' tell from it which property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _ID As Integer

    Private _AccountNumber As String

    Private _RoutingNumber As String

    Private _BankAddress As String

    Private _CompanyAddress As String

    Private _CompanyID As Integer?


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The DbType declares the column as a non-null identity, so the database assigns ID on insert.
    ''' IsDbGenerated makes LINQ to SQL leave ID out of INSERT and read the new value back.
    ''' IsPrimaryKey makes it the key the DataContext uses to identify the row.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            If ((Me._ID = value) = False) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every column in this class carries UpdateCheck.Never, so no column value is compared in the
    ''' WHERE clause on update or delete. When two edits overlap, the later SubmitChanges wins and
    ''' no conflict is reported.
    ''' </summary>
    <Column(Storage:="_AccountNumber", DbType:="Nvarchar(Max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property AccountNumber() As String
        Get
            Return Me._AccountNumber
        End Get
        Set(value As String)
            ' Ordinal, case-sensitive comparison that accepts Nothing on both sides; only a real
            ' change raises the two events.
            If (String.Equals(Me._AccountNumber, value) = False) Then
                Me.SendPropertyChanging()
                Me._AccountNumber = value
                Me.SendPropertyChanged("AccountNumber")
            End If
        End Set
    End Property

    <Column(Storage:="_RoutingNumber", DbType:="Nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property RoutingNumber() As String
        Get
            Return Me._RoutingNumber
        End Get
        Set(value As String)
            If (String.Equals(Me._RoutingNumber, value) = False) Then
                Me.SendPropertyChanging()
                Me._RoutingNumber = value
                Me.SendPropertyChanged("RoutingNumber")
            End If
        End Set
    End Property

    <Column(Storage:="_BankAddress", DbType:="NVarChar(Max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property BankAddress() As String
        Get
            Return Me._BankAddress
        End Get
        Set(value As String)
            If (String.Equals(Me._BankAddress, value) = False) Then
                Me.SendPropertyChanging()
                Me._BankAddress = value
                Me.SendPropertyChanged("BankAddress")
            End If
        End Set
    End Property

    <Column(Storage:="_CompanyAddress", DbType:="NVarChar(Max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompanyAddress() As String
        Get
            Return Me._CompanyAddress
        End Get
        Set(value As String)
            If (String.Equals(Me._CompanyAddress, value) = False) Then
                Me.SendPropertyChanging()
                Me._CompanyAddress = value
                Me.SendPropertyChanged("CompanyAddress")
            End If
        End Set
    End Property

    <Column(Storage:="_CompanyID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompanyID() As Integer?
        Get
            Return Me._CompanyID
        End Get
        Set(value As Integer?)
            If (Me._CompanyID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If ((Me.PropertyChangingEvent Is Nothing) = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
