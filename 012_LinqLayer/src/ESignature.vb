' Maps two database tables for LINQ to SQL, one row per object: a form-letter entry with a
' generated ID and a name, and a settings row with an optional company ID and a set of nullable
' yes/no flags. Each property keeps its value in a private field that the Column attribute names
' as storage, so the data context fills fields directly when loading rows and goes through the
' setters only when calling code changes a value. Every setter compares the new value with the
' stored one and only on a difference raises PropertyChanging, writes the field and raises
' PropertyChanged, which is how change tracking learns what to write back when changes are
' submitted.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' With no Name given, LINQ to SQL takes the table name from the class name.
''' </summary>
<Table> _
Public Class ESignatureFormLetters
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Dim _ID As Integer
    ''' <summary>
    ''' IsDbGenerated means the database assigns the key on insert and LINQ to SQL copies it back
    ''' into _ID after submitting; UpdateCheck.Never keeps this column out of the optimistic
    ''' concurrency comparison in update and delete statements, as it does for every column in this
    ''' file.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' Raising nothing when the value is unchanged keeps a same-value assignment from
            ' marking the object as modified.
            If ((Me._ID = value) _
                        = False) Then
                ' PropertyChanging has to fire before the field is overwritten so a listening
                ' change tracker can record the original value first; raising it after the write
                ' would record the new value as the original.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Dim _Name As String
    <Column(Storage:="_Name", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, treats two Nothing values
            ' as equal and compares ordinally with case sensitivity, so changing "abc" to "ABC"
            ' raises both events.
            If (Not (String.Equals(Me._Name, value))) Then
                Me.SendPropertyChanging()
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' One shared instance is reused for every changing notification instead of allocating new args
    ''' on each set; because the same object serves every property, a handler cannot learn from it
    ''' which property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Overridable so a derived class can extend or intercept the notification that every setter
    ''' sends just before its write.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden field behind the event and is Nothing while no
        ' handler is subscribed.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' Args carrying the property name are allocated per call, but only when a handler is
        ' listening, so objects nobody observes allocate nothing.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<Table> _
Public Class ESignatureSettings
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Dim _ID As Integer
    <Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            If ((Me._ID = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable because the column can hold NULL; Nothing in the property is read and written as
    ''' SQL NULL.
    ''' </summary>
    Dim _CompanyID As Nullable(Of Integer)
    <Column(Storage:="_CompanyID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property CompanyID() As Nullable(Of Integer)
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Nullable(Of T).Equals treats two Nothing values as equal and Nothing as unequal to
            ' any value, so going from Nothing to 5 raises both events while Nothing to Nothing
            ' raises none.
            If (Not (Me._CompanyID.Equals(value))) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    Dim _TemplateRequirePIN As Nullable(Of Boolean)
    <Column(Storage:="_TemplateRequirePIN", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property TemplateRequirePIN() As Nullable(Of Boolean)
        Get
            Return Me._TemplateRequirePIN
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' The flag has three states, Nothing, False and True; setting False when the field
            ' holds Nothing counts as a change and raises both events, while setting False over
            ' False does not.
            If (Not (Me._TemplateRequirePIN.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._TemplateRequirePIN = value
                Me.SendPropertyChanged("TemplateRequirePIN")
            End If
        End Set
    End Property

    Dim _TemplateFailAfter3Attempts As Nullable(Of Boolean)
    <Column(Storage:="_TemplateFailAfter3Attempts", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property TemplateFailAfter3Attempts() As Nullable(Of Boolean)
        Get
            Return Me._TemplateFailAfter3Attempts
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._TemplateFailAfter3Attempts.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._TemplateFailAfter3Attempts = value
                Me.SendPropertyChanged("TemplateFailAfter3Attempts")
            End If
        End Set
    End Property

    Dim _TemplateRequireSpouse As Nullable(Of Boolean)
    <Column(Storage:="_TemplateRequireSpouse", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property TemplateRequireSpouse() As Nullable(Of Boolean)
        Get
            Return Me._TemplateRequireSpouse
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._TemplateRequireSpouse.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._TemplateRequireSpouse = value
                Me.SendPropertyChanged("TemplateRequireSpouse")
            End If
        End Set
    End Property

    Dim _TemplateDownload As Nullable(Of Boolean)
    <Column(Storage:="_TemplateDownload", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property TemplateDownload() As Nullable(Of Boolean)
        Get
            Return Me._TemplateDownload
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._TemplateDownload.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._TemplateDownload = value
                Me.SendPropertyChanged("TemplateDownload")
            End If
        End Set
    End Property

    Dim _RequirePIN As Nullable(Of Boolean)
    ''' <summary>
    ''' With no DbType given, LINQ to SQL derives the column's database type from the property's
    ''' Nullable(Of Boolean) type, whereas the neighbouring flags state bit explicitly.
    ''' </summary>
    <Column(Storage:="_RequirePIN", UpdateCheck:=UpdateCheck.Never)> _
    Public Property RequirePIN() As Nullable(Of Boolean)
        Get
            Return Me._RequirePIN
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._RequirePIN.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._RequirePIN = value
                Me.SendPropertyChanged("RequirePIN")
            End If
        End Set
    End Property
    Dim _FailAfter3Attempts As Nullable(Of Boolean)
    <Column(Storage:="_FailAfter3Attempts", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property FailAfter3Attempts() As Nullable(Of Boolean)
        Get
            Return Me._FailAfter3Attempts
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._FailAfter3Attempts.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._FailAfter3Attempts = value
                Me.SendPropertyChanged("FailAfter3Attempts")
            End If
        End Set
    End Property

    Dim _Download As Nullable(Of Boolean)
    <Column(Storage:="_Download", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Download() As Nullable(Of Boolean)
        Get
            Return Me._Download
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._Download.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._Download = value
                Me.SendPropertyChanged("Download")
            End If
        End Set
    End Property

    Dim _IRSCompliance As Nullable(Of Boolean)
    <Column(Storage:="_IRSCompliance", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property IRSCompliance() As Nullable(Of Boolean)
        Get
            Return Me._IRSCompliance
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If (Not (Me._IRSCompliance.Equals(value))) Then

                Me.SendPropertyChanging()
                Me._IRSCompliance = value
                Me.SendPropertyChanged("IRSCompliance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Implementing both notification interfaces lets LINQ to SQL track this entity through these
    ''' events rather than comparing it against a full copy taken when it was loaded.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
