' Maps one row of a LINQ to SQL table, named after the class by default, onto an entity whose
' column names default to the property names. Getters read private storage fields. Each setter
' skips equal values, raises PropertyChanging, stores the value and then raises PropertyChanged
' with the property's name. Loading rows fills the storage fields directly, so only later
' assignments notify the DataContext's change tracker.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

<Table>
Public Class tblAPXMerchantBankAccount
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One args object with an empty name serves every PropertyChanging from every instance. This
    ''' saves an allocation per change, but it tells handlers nothing about which property is
    ''' changing.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs =
        New PropertyChangingEventArgs(String.Empty)

    Private _ID As Integer
    Private _MerchantId As String
    Private _MerchantBankAccountId As String
    Private _LastUpdated As Date
    Private _CompanyID As Integer
    Private _Token As String
    Private _AccountType As System.Nullable(Of Integer)
    Public Sub New()
    End Sub

    ''' <summary>
    ''' AutoSync.OnInsert copies the identity value the database generates back into _ID after an
    ''' insert. Every column here uses UpdateCheck.Never, so updates are matched on ID alone.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True,
     IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            If ((Me._ID = value) _
                = False) Then
                ' This is raised before the assignment so a tracking DataContext can snapshot the
                ' original value. Raising it afterwards would let the new value be recorded as the
                ' original.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Column(Storage:="_MerchantId", DbType:="nvarchar(max)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property MerchantId As String
        Get
            Return Me._MerchantId
        End Get
        Set(ByVal value As String)
            ' Shared String.Equals treats two Nothing values as equal and compares
            ' case-sensitively. So "ab" to "AB" raises events, but Nothing to Nothing does not.
            If (String.Equals(Me._MerchantId, value) = False) Then
                Me.SendPropertyChanging()
                Me._MerchantId = value
                Me.SendPropertyChanged("MerchantId")
            End If
        End Set
    End Property

    <Column(Storage:="_MerchantBankAccountId", DbType:="nvarchar(max)", CanBeNull:=False,
     UpdateCheck:=UpdateCheck.Never)>
    Public Property MerchantBankAccountId As String
        Get
            Return Me._MerchantBankAccountId
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._MerchantBankAccountId, value) = False) Then
                Me.SendPropertyChanging()
                Me._MerchantBankAccountId = value
                Me.SendPropertyChanged("MerchantBankAccountId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mapped column name comes from the property, LastUpdatedDate, not from the storage field
    ''' _LastUpdated.
    ''' </summary>
    <Column(Storage:="_LastUpdated", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)>
    Public Property LastUpdatedDate As Date
        Get
            Return Me._LastUpdated
        End Get
        Set(ByVal value As Date)
            If ((Me._LastUpdated = value) _
                = False) Then
                Me.SendPropertyChanging()
                Me._LastUpdated = value
                Me.SendPropertyChanged("LastUpdatedDate")
            End If
        End Set
    End Property


    <Column(Storage:="_CompanyID", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompanyID As Integer
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Integer)
            If ((Me._CompanyID = value) _
                = False) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Column(Storage:="_Token", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Token As String
        Get
            Return Me._Token
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Token, value) = False) Then
                Me.SendPropertyChanging()
                Me._Token = value
                Me.SendPropertyChanged("Token")
            End If
        End Set
    End Property

    <Column(Storage:="_AccountType", DbType:="Int", UpdateCheck:=UpdateCheck.Never)>
    Public Property AccountType As Integer?
        Get
            Return Me._AccountType
        End Get
        Set(ByVal value As Integer?)
            ' Nullable Equals counts Nothing and 0 as different, so clearing a stored 0 to Nothing
            ' still raises both events.
            If (Me._AccountType.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._AccountType = value
                Me.SendPropertyChanged("AccountType")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = True) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' The name passed in must match the public property, as "LastUpdatedDate" does above, or bound
    ''' listeners will not react to it.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = True) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
