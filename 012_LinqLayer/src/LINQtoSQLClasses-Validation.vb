' Maps three database tables to LINQ to SQL entity classes through Table and Column attributes,
' with one property per mapped column. Each column value lives in a private field named by the
' Column's Storage setting, which LINQ to SQL fills directly when it loads a row, so loading
' raises no change events. Every property setter compares the incoming value with the stored one
' and, only when they differ, calls SendPropertyChanging, assigns the field, then calls
' SendPropertyChanged with the property name. That order lets a tracking DataContext copy the
' original values before the first edit and later issue an UPDATE on SubmitChanges. Every column
' is mapped with UpdateCheck.Never, so those updates do not compare old column values to detect
' concurrent edits.
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

''' <summary>
''' Entity for one row of dbo.LacerteFileLocations; ID is the only primary key column, so the
''' DataContext identifies and caches instances by it.
''' </summary>
<Table(Name:="dbo.LacerteFileLocations")> _
Public Class LacerteFileLocation
    Implements INotifyPropertyChanging, INotifyPropertyChanged


    ''' <summary>
    ''' Backing store for the identity column; it stays 0 on a new object until an insert is
    ''' submitted and the generated value is read back into it.
    ''' </summary>
    Private _ID As Integer


    ''' <summary>
    ''' Nullable, so a NULL in the database column loads as a Nothing value rather than 0.
    ''' </summary>
    Private _EntityID As System.Nullable(Of Integer)


    Private _CompanyID As System.Nullable(Of Integer)

    ''' <summary>
    ''' Maps a bit column that allows NULL, so it has three states: True, False and Nothing.
    ''' </summary>
    Private _SyncToLacerte As System.Nullable(Of Boolean)


    ''' <summary>
    ''' The nvarchar(255) limit exists only in the mapping; nothing here checks the length of the
    ''' string before it reaches the database.
    ''' </summary>
    Private _LacerteFilePath As String

    ''' <summary>
    ''' Holds a single nvarchar(Max) string; any structure inside it is not parsed or checked by
    ''' this class.
    ''' </summary>
    Private _EntityIDs As String


    Private _LacerteTaxType As String

#Region "Extensibility Method Definitions"
#End Region

    ''' <summary>
    ''' LINQ to SQL creates entities through this parameterless constructor before it writes column
    ''' values into the storage fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' IsDbGenerated keeps this value out of INSERT statements, and AutoSync.OnInsert copies the
    ''' database-assigned identity back into _ID after the insert.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' Assigning the current value again returns without raising events, so the object is
            ' not marked as changed.
            If ((Me._ID = value) _
                        = False) Then

                ' Raised before the field changes so a tracking DataContext can still capture the
                ' old value; calling it after the assignment would leave the new value in its
                ' snapshot.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the same Nothing or the same number twice raises no events, because Nullable.Equals
    ''' treats two Nothing values as equal and otherwise compares the numbers.
    ''' </summary>
    <Column(Storage:="_EntityID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EntityID() As System.Nullable(Of Integer)
        Get
            Return Me._EntityID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Nullable.Equals is used here rather than the = operator, since with = a Nothing on
            ' either side yields Nothing instead of True or False.
            If (Me._EntityID.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._EntityID = value
                Me.SendPropertyChanged("EntityID")
            End If
        End Set
    End Property

    <Column(Storage:="_CompanyID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property CompanyID() As System.Nullable(Of Integer)
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._CompanyID.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A change between True, False and Nothing, in either direction, counts as a change and raises
    ''' both events.
    ''' </summary>
    <Column(Storage:="_SyncToLacerte", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property SyncToLacerte() As System.Nullable(Of Boolean)
        Get
            Return Me._SyncToLacerte
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._SyncToLacerte.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._SyncToLacerte = value
                Me.SendPropertyChanged("SyncToLacerte")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores any string, including Nothing and the empty string, without trimming or validation.
    ''' </summary>
    <Column(Storage:="_LacerteFilePath", DbType:="nvarchar(255)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LacerteFilePath() As String
        Get
            Return Me._LacerteFilePath
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side and compares ordinally, so a
            ' change in letter case alone counts as a change while Nothing and an empty string are
            ' treated as different.
            If (String.Equals(Me._LacerteFilePath, value) = False) Then

                Me.SendPropertyChanging()
                Me._LacerteFilePath = value
                Me.SendPropertyChanged("LacerteFilePath")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mapped as nvarchar(Max), so no column length applies to this value.
    ''' </summary>
    <Column(Storage:="_EntityIDs", DbType:="nvarchar(Max)", UpdateCheck:=UpdateCheck.Never)> _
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


    ''' <summary>
    ''' Limited to 50 characters by the mapping only; the setter accepts longer strings unchanged.
    ''' </summary>
    <Column(Storage:="_LacerteTaxType", DbType:="nvarchar(50)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property LacerteTaxType() As String
        Get
            Return Me._LacerteTaxType
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._LacerteTaxType, value) = False) Then

                Me.SendPropertyChanging()
                Me._LacerteTaxType = value
                Me.SendPropertyChanged("LacerteTaxType")
            End If
        End Set
    End Property

#Region "INotifyPropertyChanging Members"

    ''' <summary>
    ''' Change tracking listens to this event; when no handler is attached the setters still update
    ''' the field but notify no one.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    ''' <summary>
    ''' One shared instance is reused for every property and every object, so handlers of
    ''' PropertyChanging cannot learn from it which property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)


#End Region

#Region "INotifyPropertyChanged Members"

    ''' <summary>
    ''' Raised after a field changes, carrying the name of the property that was set, for data
    ''' binding and other listeners.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Change Event Invocation"

    ''' <summary>
    ''' Overridable, so a derived class can add work before a change or suppress the notification
    ''' for every property at once.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' The event's hidden backing field is Nothing until a handler is attached, so this check
        ' skips raising the event on untracked objects.
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = True) Then

            ' Passes the shared empty-name arguments, which avoids allocating a new object for
            ' every change.
            RaiseEvent PropertyChanging(Me, LacerteFileLocation.emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Called by each setter only after the field already holds the new value, so handlers that
    ''' read the property back see the updated state.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = True) Then

            ' A new arguments object is built on each call because the property name differs from
            ' setter to setter.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

#End Region

End Class


<Table()> _
Partial Public Class tblEmailTemplates
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' Backs the template key column; it is flagged as database-generated, so inserts do not send
    ''' it and SQL Server supplies the value.
    ''' </summary>
    Private _fldTemplateID As Integer

    Private _fldTemplateName As String

    Private _fldTemplateType As System.Nullable(Of Integer)

    Private _fldEmailSubject As String

    Private _fldEmailBody As String

    Private _fldEmailClosing As String

    Private _fldOfficeID As System.Nullable(Of Integer)

    Private _fldStandardTemplateID As System.Nullable(Of Integer)

    Private _EmailSubjectHTML As String

    Private _EmailBodyHTML As String

    Private _EmailClosingHTML As String

    Private _EmailAttachmentStrings As String

#Region "Extensibility Method Definitions"

#End Region

    ''' <summary>
    ''' Parameterless, as LINQ to SQL requires when it materializes query results into this class.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Both the primary key and a generated column, so the key is unknown on a new template until
    ''' the insert completes.
    ''' </summary>
    <Column(Storage:="_fldTemplateID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTemplateID() As Integer
        Get
            Return Me._fldTemplateID
        End Get
        Set(ByVal value As Integer)
            ' Plain integer comparison; setting the same key again raises no events.
            If ((Me._fldTemplateID = value) _
                        = False) Then

                Me.SendPropertyChanging()
                Me._fldTemplateID = value
                Me.SendPropertyChanged("fldTemplateID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Subject, body and closing are kept in separate text columns, each mapped as nvarchar(max)
    ''' with no length check here.
    ''' </summary>
    <Column(Storage:="_fldTemplateName", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTemplateName() As String
        Get
            Return Me._fldTemplateName
        End Get
        Set(ByVal value As String)
            ' The comparison is case-sensitive, so renaming only the case of a template still
            ' raises both events.
            If (String.Equals(Me._fldTemplateName, value) = False) Then

                Me.SendPropertyChanging()
                Me._fldTemplateName = value
                Me.SendPropertyChanged("fldTemplateName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A NULL type column loads as Nothing; setting Nothing over Nothing is ignored.
    ''' </summary>
    <Column(Storage:="_fldTemplateType", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTemplateType() As System.Nullable(Of Integer)
        Get
            Return Me._fldTemplateType
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldTemplateType.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._fldTemplateType = value
                Me.SendPropertyChanged("fldTemplateType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain-text subject; the HTML form is stored independently in EmailSubjectHTML, and setting
    ''' one never updates the other.
    ''' </summary>
    <Column(Storage:="_fldEmailSubject", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldEmailSubject() As String
        Get
            Return Me._fldEmailSubject
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldEmailSubject, value) = False) Then

                Me.SendPropertyChanging()
                Me._fldEmailSubject = value
                Me.SendPropertyChanged("fldEmailSubject")
            End If
        End Set
    End Property

    <Column(Storage:="_fldEmailBody", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldEmailBody() As String
        Get
            Return Me._fldEmailBody
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldEmailBody, value) = False) Then

                Me.SendPropertyChanging()
                Me._fldEmailBody = value
                Me.SendPropertyChanged("fldEmailBody")
            End If
        End Set
    End Property

    <Column(Storage:="_fldEmailClosing", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldEmailClosing() As String
        Get
            Return Me._fldEmailClosing
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fldEmailClosing, value) = False) Then

                Me.SendPropertyChanging()
                Me._fldEmailClosing = value
                Me.SendPropertyChanged("fldEmailClosing")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a template with no office value stores NULL rather than a number.
    ''' </summary>
    <Column(Storage:="_fldOfficeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldOfficeID() As System.Nullable(Of Integer)
        Get
            Return Me._fldOfficeID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldOfficeID.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._fldOfficeID = value
                Me.SendPropertyChanged("fldOfficeID")
            End If
        End Set
    End Property

    <Column(Storage:="_fldStandardTemplateID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldStandardTemplateID() As System.Nullable(Of Integer)
        Get
            Return Me._fldStandardTemplateID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._fldStandardTemplateID.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._fldStandardTemplateID = value
                Me.SendPropertyChanged("fldStandardTemplateID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this property does not touch fldEmailSubject, so the plain and HTML fields can hold
    ''' different text.
    ''' </summary>
    <Column(Storage:="_EmailSubjectHTML", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EmailSubjectHTML() As String
        Get
            Return Me._EmailSubjectHTML
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._EmailSubjectHTML, value) = False) Then

                Me.SendPropertyChanging()
                Me._EmailSubjectHTML = value
                Me.SendPropertyChanged("EmailSubjectHTML")
            End If
        End Set
    End Property

    <Column(Storage:="_EmailBodyHTML", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EmailBodyHTML() As String
        Get
            Return Me._EmailBodyHTML
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._EmailBodyHTML, value) = False) Then

                Me.SendPropertyChanging()
                Me._EmailBodyHTML = value
                Me.SendPropertyChanged("EmailBodyHTML")
            End If
        End Set
    End Property

    <Column(Storage:="_EmailClosingHTML", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EmailClosingHTML() As String
        Get
            Return Me._EmailClosingHTML
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._EmailClosingHTML, value) = False) Then

                Me.SendPropertyChanging()
                Me._EmailClosingHTML = value
                Me.SendPropertyChanged("EmailClosingHTML")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as one NVarChar(MAX) string; this class does not split or validate its contents.
    ''' </summary>
    <Column(Storage:="_EmailAttachmentStrings", DbType:="NVarChar(MAX)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property EmailAttachmentStrings() As String
        Get
            Return Me._EmailAttachmentStrings
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._EmailAttachmentStrings, value) = False) Then

                Me.SendPropertyChanging()
                Me._EmailAttachmentStrings = value
                Me.SendPropertyChanged("EmailAttachmentStrings")
            End If
        End Set
    End Property

#Region "INotifyPropertyChanging Members"

    ''' <summary>
    ''' Tracking of template edits depends on a handler being attached here before any setter runs.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    ''' <summary>
    ''' Shared by all template objects; the arguments carry no property name, and one allocation
    ''' serves every change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

#End Region

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Change Event Invocation"

    ''' <summary>
    ''' Called by each setter before it assigns, so listeners see the old value when they read the
    ''' property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = True) Then

            RaiseEvent PropertyChanging(Me, tblEmailTemplates.emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Notifies after the field holds the new value; overriding it affects every property of the
    ''' class.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = True) Then

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

#End Region

End Class

<Table(Name:="")> _
Public Partial Class Emails
    Implements INotifyPropertyChanging, INotifyPropertyChanged


    ''' <summary>
    ''' Identity key of the email row; IsDbGenerated together with AutoSync.OnInsert means a new
    ''' object gets its value only after a successful insert.
    ''' </summary>
    Private _EmailID As Integer

    Private _ContactID As System.Nullable(Of Integer)

    Private _SentFrom As String

    Private _SentTo As String

    Private _SentOn As System.Nullable(Of Date)

    Private _Subject As String

    Private _Category As System.Nullable(Of Integer)

#Region "Extensibility Method Definitions"
#End Region

    ''' <summary>
    ''' Needed so LINQ to SQL can construct the object before setting the storage fields from a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' UpdateCheck.Never also applies to the key, so it plays no part in concurrency checks when a
    ''' row is updated.
    ''' </summary>
    <Column(Storage:="_EmailID", AutoSync:=AutoSync.OnInsert, DbType:="int not null identity", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property EmailID() As Integer
        Get
            Return Me._EmailID
        End Get
        Set(ByVal value As Integer)
            If ((Me._EmailID = value) _
           = False) Then

                Me.SendPropertyChanging()
                Me._EmailID = value
                Me.SendPropertyChanged("EmailID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing here means the email row stores NULL for this column.
    ''' </summary>
    <Column(Storage:="_ContactID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property ContactID() As System.Nullable(Of Integer)
        Get
            Return Me._ContactID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._ContactID.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._ContactID = value
                Me.SendPropertyChanged("ContactID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter does not check address format or length; the 255-character limit lives only in
    ''' the column mapping.
    ''' </summary>
    <Column(Storage:="_SentFrom", DbType:="nvarchar(255)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property SentFrom() As String
        Get
            Return Me._SentFrom
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._SentFrom, value) = False) Then

                Me.SendPropertyChanging()
                Me._SentFrom = value
                Me.SendPropertyChanged("SentFrom")
            End If
        End Set
    End Property


    <Column(Storage:="_SentTo", DbType:="nvarchar(255)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property SentTo() As String
        Get
            Return Me._SentTo
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._SentTo, value) = False) Then

                Me.SendPropertyChanging()
                Me._SentTo = value
                Me.SendPropertyChanged("SentTo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mapped to DateTime; an unset time is Nothing and is saved as NULL.
    ''' </summary>
    <Column(Storage:="_SentOn", DbType:="DateTime", UpdateCheck:=UpdateCheck.Never)> _
    Public Property SentOn() As System.Nullable(Of Date)
        Get
            Return Me._SentOn
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Equal Date values, or Nothing on both sides, count as no change, so no event is
            ' raised and the object stays unmodified.
            If (Me._SentOn.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._SentOn = value
                Me.SendPropertyChanged("SentOn")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Case-sensitive comparison applies, so a subject that differs only by case is saved as an
    ''' edit.
    ''' </summary>
    <Column(Storage:="_Subject", DbType:="nvarchar(255)", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Subject() As String
        Get
            Return Me._Subject
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Subject, value) = False) Then

                Me.SendPropertyChanging()
                Me._Subject = value
                Me.SendPropertyChanged("Subject")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as a nullable int with no range check in the setter, so any integer or Nothing is
    ''' accepted.
    ''' </summary>
    <Column(Storage:="_Category", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Category() As System.Nullable(Of Integer)
        Get
            Return Me._Category
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._Category.Equals(value) = False) Then

                Me.SendPropertyChanging()
                Me._Category = value
                Me.SendPropertyChanged("Category")
            End If
        End Set
    End Property

#Region "INotifyPropertyChanging Members"

    ''' <summary>
    ''' Attaching a tracking DataContext subscribes here; setters raise it just before each change
    ''' of value.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    ''' <summary>
    ''' Reused for every change across all email objects, so it carries no property name.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)


#End Region

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Change Event Invocation"

    ''' <summary>
    ''' Skips raising when no handler is attached, so edits to untracked email objects cost only the
    ''' comparison and the assignment.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If ((Not (Me.PropertyChangingEvent) Is Nothing) _
                    = True) Then

            RaiseEvent PropertyChanging(Me, Emails.emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Runs after the assignment with the property name passed by the setter, so handlers can
    ''' refresh just that property.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If ((Not (Me.PropertyChangedEvent) Is Nothing) _
                    = True) Then

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

#End Region

End Class
