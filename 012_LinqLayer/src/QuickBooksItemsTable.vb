' Maps rows of dbo.QuickBooksItems for LINQ to SQL. Each row has an identity key, four text
' columns marked non-nullable and a company number. Setters compare, raise PropertyChanging,
' assign, then raise PropertyChanged, which lets a DataContext track edits for SubmitChanges.
' Values loaded from the database go straight into the Storage fields without events. Every
' non-key column uses UpdateCheck.Never, so updates match the row on id alone.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.QuickBooksItems")>
Public Class QuickBooksItemsTable
    Implements INotifyPropertyChanging, INotifyPropertyChanged

#Region "PROPERTIES"
    Private _id As Integer
    ''' <summary>
    ''' The database fills id. A new object keeps 0 until the insert is submitted, after which
    ''' AutoSync.OnInsert copies the generated value in.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DBType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If Me._id <> value Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    Private _FullIName As System.String
    ''' <summary>
    ''' Name maps this property to the FullName column even though the property and field are
    ''' spelled FullIName. Queries written against FullIName are translated to FullName.
    ''' </summary>
    <Column(Storage:="_FullIName", Name:="FullName", DBType:="NVarChar(100)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property FullIName() As System.String
        Get
            Return Me._FullIName
        End Get
        Set(ByVal value As System.String)
            ' String.Equals is ordinal and case-sensitive, so "Item" to "ITEM" raises both events.
            If (String.Equals(Me._FullIName, value) = False) Then
                Me.SendPropertyChanging()
                Me._FullIName = value
                Me.SendPropertyChanged("FullIName")
            End If
        End Set
    End Property

    Private _ListID As System.String
    ''' <summary>
    ''' CanBeNull False declares the column non-nullable for LINQ to SQL, but nothing in the setter
    ''' stops Nothing from being assigned.
    ''' </summary>
    <Column(Storage:="_ListID", DbType:="NVarChar(20)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property ListID() As System.String
        Get
            Return Me._ListID
        End Get
        Set(ByVal value As System.String)
            If (String.Equals(Me._ListID, value) = False) Then
                Me.SendPropertyChanging()
                Me._ListID = value
                Me.SendPropertyChanged("ListID")
            End If
        End Set
    End Property

    Private _StoredValue As System.String
    <Column(Storage:="_StoredValue", DbType:="NVarChar(128)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property StoredValue() As System.String
        Get
            Return Me._StoredValue
        End Get
        Set(ByVal value As System.String)
            If ((String.Equals(Me._StoredValue, value) = False)) Then
                Me.SendPropertyChanging()
                Me._StoredValue = value
                Me.SendPropertyChanged("StoredValue")
            End If
        End Set
    End Property

    Private _ItemType As System.String
    <Column(Storage:="_ItemType", DbType:="NVarChar(255)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property ItemType() As System.String
        Get
            Return Me._ItemType
        End Get
        Set(ByVal value As System.String)
            If ((String.Equals(Me._ItemType, value) = False)) Then
                Me.SendPropertyChanging()
                Me._ItemType = value
                Me.SendPropertyChanged("ItemType")
            End If
        End Set
    End Property

    Private _CompanyID As Integer
    ''' <summary>
    ''' A plain Integer, not Nullable. A new object starts at 0, and setting 0 on it raises no
    ''' events because the values are already equal.
    ''' </summary>
    <Column(Storage:="_CompanyID", DbType:="INT", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompanyID() As Integer
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Integer)
            If Me._CompanyID <> value Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property
#End Region

#Region "CONSTRUCTORS"
#End Region

#Region "PROPERTIES CHANGE TRACKING"
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shared by all instances and reused on every raise, so a change costs no allocation for the
    ''' changing arguments.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)
    ''' <summary>
    ''' Called before each assignment so a tracking DataContext can snapshot the original values
    ''' first.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Carries the public property name, for example "FullIName" rather than the FullName column.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

End Class
