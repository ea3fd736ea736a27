' Maps rows of dbo.ProFileFileLocations for LINQ to SQL. Each row has an identity key, optional
' company, year and project-description numbers, a sync flag, a file path, a tax-type string and
' an unbounded EntityIDs string. Every setter follows one pattern: skip when the value is equal;
' otherwise raise PropertyChanging, assign the backing field and raise PropertyChanged with the
' public property name. Several backing fields are named differently from their properties.
' Storage refers to the field, while the column name, with no Name given, comes from the property.
' Every non-key column uses UpdateCheck.Never, so an update's WHERE clause holds only ID and the
' last SubmitChanges wins.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.ProFileFileLocations")>
Public Class ProFileFileLocation
    Implements INotifyPropertyChanging, INotifyPropertyChanged
#Region "PROPERTIES"
    Private _ID As Integer
    ''' <summary>
    ''' NOT NULL IDENTITY in DbType is what DataContext.CreateDatabase would use when generating the
    ''' table. IsDbGenerated keeps ID out of inserts, and AutoSync.OnInsert reads the generated
    ''' number back after SubmitChanges.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DBType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            If Me._ID <> value Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Private _CompanyID As Nullable(Of Integer)
    <Column(Storage:="_CompanyID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property CompanyID() As Nullable(Of Integer)
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Comparing Nothing with 0 gives unequal, so assigning 0 on a fresh object still marks
            ' it changed, and the column receives 0 rather than NULL.
            If Not Me._CompanyID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    Private _SyncToLacerte As Nullable(Of Boolean)
    ''' <summary>
    ''' LINQ to SQL reads and writes _SyncToLacerte directly through Storage. The column it maps to
    ''' takes its name from the property, SyncToProFile.
    ''' </summary>
    <Column(Storage:="_SyncToLacerte", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property SyncToProFile() As Nullable(Of Boolean)
        Get
            Return Me._SyncToLacerte
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Me._SyncToLacerte.Equals(value) Then
                Me.SendPropertyChanging()
                Me._SyncToLacerte = value
                ' The event reports SyncToProFile, the name that binders and the tracker see, not
                ' the field name.
                Me.SendPropertyChanged("SyncToProFile")
            End If
        End Set
    End Property

    Private _LacerteFilePath As String
    ''' <summary>
    ''' The setter neither trims nor checks length, so a value longer than 255 characters reaches
    ''' the database unchanged.
    ''' </summary>
    <Column(Storage:="_LacerteFilePath", DbType:="nvarchar(255)", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProFileFilePath() As String
        Get
            Return Me._LacerteFilePath
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._LacerteFilePath, value) = False) Then
                Me.SendPropertyChanging()
                Me._LacerteFilePath = value
                Me.SendPropertyChanged("ProFileFilePath")
            End If
        End Set
    End Property

    Private _LacerteTaxType As String
    <Column(Storage:="_LacerteTaxType", DbType:="nvarchar(50)", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProFileTaxType() As String
        Get
            Return Me._LacerteTaxType
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._LacerteTaxType, value) = False) Then
                Me.SendPropertyChanging()
                Me._LacerteTaxType = value
                Me.SendPropertyChanged("ProFileTaxType")
            End If
        End Set
    End Property

    Private _EntityIDs As String
    ''' <summary>
    ''' nvarchar(Max) has no length limit. The property stores the whole string as given, so any
    ''' structure inside it is handled by whatever code reads it.
    ''' </summary>
    <Column(Storage:="_EntityIDs", DbType:="nvarchar(Max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property EntityIDs() As String
        Get
            Return Me._EntityIDs
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._EntityIDs, value) = False) Then
                Me.SendPropertyChanging()
                Me._EntityIDs = value
                Me.SendPropertyChanged("EntityIDs")
            End If
        End Set
    End Property

    Private _Year As Nullable(Of Integer)
    ''' <summary>
    ''' There is no range check; Nothing is written as NULL, and any integer is accepted.
    ''' </summary>
    <Column(Storage:="_Year", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property Year() As Nullable(Of Integer)
        Get
            Return Me._Year
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Me._Year.Equals(value) Then
                Me.SendPropertyChanging()
                Me._Year = value
                Me.SendPropertyChanged("Year")
            End If
        End Set
    End Property

    Private _ProjectDescriptionID As Nullable(Of Integer)
    <Column(Storage:="_ProjectDescriptionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ProjectDescriptionID() As Nullable(Of Integer)
        Get
            Return Me._ProjectDescriptionID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Me._ProjectDescriptionID.Equals(value) Then
                Me.SendPropertyChanging()
                Me._ProjectDescriptionID = value
                Me.SendPropertyChanged("ProjectDescriptionID")
            End If
        End Set
    End Property
#End Region

#Region "Constructors"
#End Region

#Region "PROPERTIES CHANGE TRACKING"
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)
    ''' <summary>
    ''' Fires before the assignment so a tracking DataContext can copy the old values. When no
    ''' handler is attached, the setter only assigns.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new argument object on each call because each raise carries a different property
    ''' name, unlike the shared changing arguments.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

End Class
