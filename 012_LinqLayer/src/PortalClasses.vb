' Maps three database tables to LINQ to SQL entity classes. Each property wraps a private field
' named in its column's Storage setting, and a DataContext fills those fields directly when it
' loads rows, so loading skips the setters and raises no events. When code assigns a property, the
' setter raises PropertyChanging before the field changes and PropertyChanged after it. The
' DataContext's change tracker relies on that order to keep the original value and then mark the
' entity as modified for SubmitChanges. Each class declares its own events and raise helpers; none
' of them share a base class.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
''' <summary>
''' Binds the class to the LinkedQuestionnaires table, so a DataContext returns that table's rows as
''' instances of this class through GetTable(Of LinkedQuestionnaire).
''' </summary>
<Table(Name:="LinkedQuestionnaires")>
Public Class LinkedQuestionnaire
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    ''' <summary>
    ''' One shared args object with an empty property name serves every PropertyChanging raise in
    ''' every instance, so no object is allocated per change. Listeners learn that the entity is
    ''' about to change, but not which property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _ID As Integer
    ''' <summary>
    ''' The database assigns the identity on insert, so a new entity's ID stays at the Integer
    ''' default 0 until SubmitChanges runs. UpdateCheck.Never keeps this column, like every column
    ''' in these classes, out of optimistic concurrency checks. An update therefore succeeds even if
    ''' another user changed the row after it was read.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="INT NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            ' The inequality guard means that assigning the current value raises neither event, so
            ' the entity does not start being tracked as changed.
            If (Me._ID <> value) Then
                ' PropertyChanging must fire before the field is written so the tracker can copy
                ' the original values; if it fired afterwards, the new value would be recorded as
                ' the original.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' QuestionnaireID, QuestionID, AnswerID and LinkedQuestionnaireID use the same guarded setter
    ''' as ID. An Integer field starts at 0, so a new entity inserts 0 into any of these columns
    ''' that was never assigned.
    ''' </summary>
    Private _QuestionnaireID As Integer
    <Column(Storage:="_QuestionnaireID", DbType:="INT", UpdateCheck:=UpdateCheck.Never)>
    Public Property QuestionnaireID As Integer
        Get
            Return Me._QuestionnaireID
        End Get
        Set(value As Integer)
            If (Me._QuestionnaireID <> value) Then
                Me.SendPropertyChanging()
                Me._QuestionnaireID = value
                Me.SendPropertyChanged("QuestionnaireID")
            End If
        End Set
    End Property

    Private _QuestionID As Integer
    <Column(Storage:="_QuestionID", DbType:="INT", UpdateCheck:=UpdateCheck.Never)>
    Public Property QuestionID As Integer
        Get
            Return Me._QuestionID
        End Get
        Set(value As Integer)
            If (Me._QuestionID <> value) Then
                Me.SendPropertyChanging()
                Me._QuestionID = value
                Me.SendPropertyChanged("QuestionID")
            End If
        End Set
    End Property

    Private _AnswerID As Integer
    <Column(Storage:="_AnswerID", DbType:="INT", UpdateCheck:=UpdateCheck.Never)>
    Public Property AnswerID As Integer
        Get
            Return Me._AnswerID
        End Get
        Set(value As Integer)
            If (Me._AnswerID <> value) Then
                Me.SendPropertyChanging()
                Me._AnswerID = value
                Me.SendPropertyChanged("AnswerID")
            End If
        End Set
    End Property

    Private _LinkedQuestionnaireID As Integer
    <Column(Storage:="_LinkedQuestionnaireID", DbType:="INT", UpdateCheck:=UpdateCheck.Never)>
    Public Property LinkedQuestionnaireID As Integer
        Get
            Return Me._LinkedQuestionnaireID
        End Get
        Set(value As Integer)
            If (Me._LinkedQuestionnaireID <> value) Then
                Me.SendPropertyChanging()
                Me._LinkedQuestionnaireID = value
                Me.SendPropertyChanged("LinkedQuestionnaireID")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the delegate field VB generates behind the PropertyChanging
        ' event; it stays Nothing until a handler, such as the DataContext's tracker, attaches.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing notification, each PropertyChanged raise allocates new args that carry
    ''' the property name, so listeners can react to that one property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub


End Class

<Table(Name:="CompanyGroups")>
Public Class CompanyGroup
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _ID As Integer
    ''' <summary>
    ''' AutoSync.OnInsert has the generated identity copied back into _ID after the INSERT, so the
    ''' new group can be referenced by ID right after SubmitChanges.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            If (Me._ID <> value) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property


    Private _Name As String
    ''' <summary>
    ''' The table column is GroupName while the property is Name, so queries on Name translate to
    ''' GroupName. CanBeNull False marks the column as not accepting NULL.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="GroupName", Storage:="_Name", DbType:="nvarchar(64)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals compares ordinally and accepts Nothing on either side.
            ' Going from Nothing to a value, or back, counts as a change, while Nothing to Nothing
            ' does not; a case-only edit such as "a" to "A" also counts as a change.
            If (Not String.Equals(Me._Name, value)) Then
                Me.SendPropertyChanging()
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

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

<Table(Name:="ESignTemplates")>
Public Class ESignTemplate
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _ID As Integer
    ''' <summary>
    ''' IsDbGenerated marks this key as filled by the database on insert even though the DbType text
    ''' here says only int.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            If (Me._ID <> value) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Private _Name As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="nvarchar(128)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._Name, value)) Then
                Me.SendPropertyChanging()
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property

    Private _DocumentPath As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentPath", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentPath() As String
        Get
            Return Me._DocumentPath
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._DocumentPath, value)) Then
                Me.SendPropertyChanging()
                Me._DocumentPath = value
                Me.SendPropertyChanged("DocumentPath")
            End If
        End Set
    End Property

    Private _Template As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Template", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Template() As String
        Get
            Return Me._Template
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._Template, value)) Then
                Me.SendPropertyChanging()
                Me._Template = value
                Me.SendPropertyChanged("Template")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dim at class level declares a Private field, so this field behaves like the other backing
    ''' fields.
    ''' </summary>
    Dim _DocumentName As String
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DocumentName", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentName() As String
        Get
            Return Me._DocumentName
        End Get
        Set(ByVal value As String)
            If (Not String.Equals(Me._DocumentName, value)) Then
                Me.SendPropertyChanging()
                Me._DocumentName = value
                Me.SendPropertyChanged("DocumentName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable(Of Boolean) lets the bit column be NULL, giving three states: True, False and
    ''' Nothing.
    ''' </summary>
    Private _RequirePIN As Nullable(Of Boolean)
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RequirePIN", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property RequirePIN() As Nullable(Of Boolean)
        Get
            Return Me._RequirePIN
        End Get
        Set(value As Nullable(Of Boolean))
            ' Nullable.Equals works even when no value is held: Nothing equals Nothing, Nothing
            ' differs from False, and two set values compare by value. A change from Nothing to
            ' False therefore raises both events.
            If Not (Me._RequirePIN.Equals(value)) Then
                Me.SendPropertyChanging()
                Me._RequirePIN = value
                Me.SendPropertyChanged("RequirePIN")
            End If
        End Set
    End Property

    Private _FailAfter3Attempts As Nullable(Of Boolean)
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FailAfter3Attempts", UpdateCheck:=UpdateCheck.Never)>
    Public Property FailAfter3Attempts() As Nullable(Of Boolean)
        Get
            Return Me._FailAfter3Attempts
        End Get
        Set(value As Nullable(Of Boolean))
            If Not (Me._FailAfter3Attempts.Equals(value)) Then
                Me.SendPropertyChanging()
                Me._FailAfter3Attempts = value
                Me.SendPropertyChanged("FailAfter3Attempts")
            End If
        End Set
    End Property

    Private _SpouseRequired As Nullable(Of Boolean)
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SpouseRequired", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property SpouseRequired() As Nullable(Of Boolean)
        Get
            Return Me._SpouseRequired
        End Get
        Set(value As Nullable(Of Boolean))
            If Not (Me._SpouseRequired.Equals(value)) Then
                Me.SendPropertyChanging()
                Me._SpouseRequired = value
                Me.SendPropertyChanged("SpouseRequired")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable, so a derived entity can add behaviour around the notification; an override that
    ''' skips the raise leaves the tracker unaware of the change.
    ''' </summary>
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
