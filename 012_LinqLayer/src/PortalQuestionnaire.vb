' Maps three XML-holding tables and one reminder-settings table onto classes that LINQ to SQL can
' load, track and save. The Table and Column attributes tell the data context which table and
' column each class and property belongs to. Each Storage name points at a backing field, which
' the mapping can fill directly without going through a setter. Every setter follows the same
' sequence: compare the new value with the stored one, raise PropertyChanging, write the field,
' then raise PropertyChanged with the property's name. Because the classes raise these events
' themselves, a change tracker can note which entities were modified without comparing whole
' objects.
Imports System.ComponentModel
Imports System.Data.Linq.Mapping

''' <summary>
''' Each row holds only a database-generated key and one XML document, so any structure inside the
''' questionnaire is carried by the XElement rather than by columns.
''' </summary>
<Table(Name:="PortalQuestionnaires")> _
Public Class PortalQuestionnaire
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging event.
    ''' A listener learns that this entity is about to change but not which property, so no new
    ''' argument object is needed on each set.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "Properties"

    Private _ID As Integer

''' <summary>
''' IsDbGenerated means the key is assigned by the database on insert and read back into _ID, so a
''' new object keeps 0 until it is saved. UpdateCheck.Never leaves this column out of the
''' concurrency check on update, and the same setting recurs on every column below.
''' </summary>
<Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' Assigning the value already held, such as setting 5 over 5, returns without raising
            ' either event, so the entity is not marked as modified.
            If Me._ID <> value Then
                ' PropertyChanging must fire while the field still holds the old value, so a
                ' tracker can record the original before the assignment on the next line replaces
                ' it.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    Private _Xml As XElement

''' <summary>
''' The xml column type is matched to an XElement property, so the whole document is read and
''' written as one value.
''' </summary>
<Column(Storage:="_Xml", DbType:="xml", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Xml() As XElement
        Get
            Return Me._Xml
        End Get
        Set(ByVal value As XElement)
            ' XElement is compared with Object.Equals, which matches references. Assigning a
            ' different but identical tree counts as a change. Editing the current tree in place
            ' never passes through this setter, so no events are raised.
            If Not Object.Equals(Me._Xml, value) Then
                Me.SendPropertyChanging()
                Me._Xml = value
                Me.SendPropertyChanged("Xml")
            End If
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Only the base constructor runs, so a new instance has ID 0 and Xml set to Nothing until they
    ''' are assigned or loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

    ''' <summary>
    ''' Overridable so a derived class can add work before each change. Any override must still
    ''' raise the event, or modifications stop being reported.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' RaiseEvent with no attached handlers does nothing, so an entity used outside a data
        ' context can still be set freely.
        RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End Sub

    ''' <summary>
    ''' A new argument object is built on each call because it carries the property name, unlike the
    ''' shared changing arguments.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class

''' <summary>
''' Has the same shape and change-notification sequence as PortalQuestionnaire, mapped to the
''' questions table. It relies on the implicit constructor, so ID starts at 0 and Xml at Nothing.
''' </summary>
<Table(Name:="PortalQuestionnaireQuestions")> _
Public Class PortalQuestionnaireQuestion
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _ID As Integer

<Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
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

    Private _Xml As XElement

<Column(Storage:="_Xml", DbType:="xml", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Xml() As XElement
        Get
            Return Me._Xml
        End Get
        Set(ByVal value As XElement)
            ' This is the same reference comparison used for the questionnaire Xml property: only
            ' assigning another XElement instance, or Nothing over a tree, counts as a change.
            If Not Object.Equals(Me._Xml, value) Then
                Me.SendPropertyChanging()
                Me._Xml = value
                Me.SendPropertyChanged("Xml")
            End If
        End Set
    End Property

    Protected Overridable Sub SendPropertyChanging()
        RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class


''' <summary>
''' Has the same two-column shape mapped to the choices table. Questionnaires, questions and choices
''' are separate tables with no association attributes, so any link between them must live inside
''' the XML or be made by calling code.
''' </summary>
<Table(Name:="PortalQuestionnaireChoices")> _
Public Class PortalQuestionnaireChoice
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private _ID As Integer

<Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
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

    Private _Xml As XElement

<Column(Storage:="_Xml", DbType:="xml", UpdateCheck:=UpdateCheck.Never)> _
    Public Property Xml() As XElement
        Get
            Return Me._Xml
        End Get
        Set(ByVal value As XElement)
            If Not Object.Equals(Me._Xml, value) Then
                Me.SendPropertyChanging()
                Me._Xml = value
                Me.SendPropertyChanged("Xml")
            End If
        End Set
    End Property

    Protected Overridable Sub SendPropertyChanging()
        RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class


''' <summary>
''' The table name includes the dbo schema, unlike the three tables above. One row holds three
''' numbered reminder stages and a text stage, each with its own enabled flag, amount and interval
''' type, plus a company key and an optional event type key.
''' </summary>
<Table(Name:="dbo.tblAutoReminderIntervals")> _
Public Class tblAutoReminderIntervals
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' The backing fields start at their type defaults: 0 for Integer and Double, False for Boolean
    ''' and Nothing for String. A new row therefore has every stage disabled until the fields are
    ''' set.
    ''' </summary>
    Private _fldAutoReminderID As Integer
    Private _fldCompanyID As Integer
    Private _fldFirstEnabled As Boolean
    Private _fldFirstAmount As Double
    Private _fldFirstIntervalType As String
    Private _fldSecondEnabled As Boolean
    Private _fldSecondAmount As Double
    Private _fldSecondIntervalType As String
    Private _fldThirdEnabled As Boolean
    Private _fldThirdAmount As Double
    Private _fldThirdIntervalType As String
    Private _fldTextEnabled As Boolean
    Private _fldTextAmount As Double
    Private _fldTextIntervalType As String
    Private _fldTextTemplate As String
    Private _fldTextOptionID As Integer
    Private _fldTextCustom As String
    ''' <summary>
    ''' This is the only nullable field, so it alone can record that no event type is set, as
    ''' distinct from 0.
    ''' </summary>
    Private _fldEventTypeID As Nullable(Of Integer)

    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The key is generated by the database, so an unsaved row keeps 0 here until the insert
    ''' returns the new value.
    ''' </summary>
    <Column(Storage:="_fldAutoReminderID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldAutoReminderID() As Integer
        Get
            Return Me._fldAutoReminderID
        End Get
        Set(ByVal value As Integer)
            If Me._fldAutoReminderID <> value Then
                Me.SendPropertyChanging()
                Me._fldAutoReminderID = value
                Me.SendPropertyChanged("fldAutoReminderID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a plain int column with no association, so the company key is stored as a number and
    ''' is not checked against any other class here.
    ''' </summary>
    <Column(Storage:="_fldCompanyID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldCompanyID() As Integer
        Get
            Return Me._fldCompanyID
        End Get
        Set(ByVal value As Integer)
            If Me._fldCompanyID <> value Then
                Me.SendPropertyChanging()
                Me._fldCompanyID = value
                Me.SendPropertyChanged("fldCompanyID")
            End If
        End Set
    End Property

    <Column(Storage:="_fldFirstEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldFirstEnabled() As Boolean
        Get
            Return Me._fldFirstEnabled
        End Get
        Set(ByVal value As Boolean)
            If Me._fldFirstEnabled <> value Then
                Me.SendPropertyChanging()
                Me._fldFirstEnabled = value
                Me.SendPropertyChanged("fldFirstEnabled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SQL float column type corresponds to Double, so the amount can hold fractions such as
    ''' 1.5, not only whole counts.
    ''' </summary>
    <Column(Storage:="_fldFirstAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldFirstAmount() As Double
        Get
            Return Me._fldFirstAmount
        End Get
        Set(ByVal value As Double)
            ' Double comparison with <> is True when both sides are NaN, so assigning NaN over NaN
            ' still raises both events. Assigning 2.0 over 2.0 raises nothing.
            If Me._fldFirstAmount <> value Then
                Me.SendPropertyChanging()
                Me._fldFirstAmount = value
                Me.SendPropertyChanged("fldFirstAmount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mapping declares this column as not accepting null and holding at most 10 characters, so
    ''' callers are expected to supply a short non-Nothing string before saving.
    ''' </summary>
    <Column(Storage:="_fldFirstIntervalType", DbType:="nvarchar(10)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldFirstIntervalType() As String
        Get
            Return Me._fldFirstIntervalType
        End Get
        Set(ByVal value As String)
            ' Shared String.Equals compares ordinally and accepts Nothing on either side. Nothing
            ' against Nothing counts as equal, while "Day" against "day" and Nothing against ""
            ' both count as changes.
            If String.Equals(Me._fldFirstIntervalType, value) = False Then
                Me.SendPropertyChanging()
                Me._fldFirstIntervalType = value
                Me.SendPropertyChanged("fldFirstIntervalType")
            End If
        End Set
    End Property

    <Column(Storage:="_fldSecondEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldSecondEnabled() As Boolean
        Get
            Return Me._fldSecondEnabled
        End Get
        Set(ByVal value As Boolean)
            If Me._fldSecondEnabled <> value Then
                Me.SendPropertyChanging()
                Me._fldSecondEnabled = value
                Me.SendPropertyChanged("fldSecondEnabled")
            End If
        End Set
    End Property

    <Column(Storage:="_fldSecondAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldSecondAmount() As Double
        Get
            Return Me._fldSecondAmount
        End Get
        Set(ByVal value As Double)
            If Me._fldSecondAmount <> value Then
                Me.SendPropertyChanging()
                Me._fldSecondAmount = value
                Me.SendPropertyChanged("fldSecondAmount")
            End If
        End Set
    End Property

    <Column(Storage:="_fldSecondIntervalType", DbType:="nvarchar(10)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldSecondIntervalType() As String
        Get
            Return Me._fldSecondIntervalType
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._fldSecondIntervalType, value) = False Then
                Me.SendPropertyChanging()
                Me._fldSecondIntervalType = value
                Me.SendPropertyChanged("fldSecondIntervalType")
            End If
        End Set
    End Property

    <Column(Storage:="_fldThirdEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldThirdEnabled() As Boolean
        Get
            Return Me._fldThirdEnabled
        End Get
        Set(ByVal value As Boolean)
            If Me._fldThirdEnabled <> value Then
                Me.SendPropertyChanging()
                Me._fldThirdEnabled = value
                Me.SendPropertyChanged("fldThirdEnabled")
            End If
        End Set
    End Property

    <Column(Storage:="_fldThirdAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldThirdAmount() As Double
        Get
            Return Me._fldThirdAmount
        End Get
        Set(ByVal value As Double)
            If Me._fldThirdAmount <> value Then
                Me.SendPropertyChanging()
                Me._fldThirdAmount = value
                Me.SendPropertyChanged("fldThirdAmount")
            End If
        End Set
    End Property

    <Column(Storage:="_fldThirdIntervalType", DbType:="nvarchar(10)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldThirdIntervalType() As String
        Get
            Return Me._fldThirdIntervalType
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._fldThirdIntervalType, value) = False Then
                Me.SendPropertyChanging()
                Me._fldThirdIntervalType = value
                Me.SendPropertyChanged("fldThirdIntervalType")
            End If
        End Set
    End Property

    <Column(Storage:="_fldTextEnabled", DbType:="bit", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextEnabled() As Boolean
        Get
            Return Me._fldTextEnabled
        End Get
        Set(ByVal value As Boolean)
            If Me._fldTextEnabled <> value Then
                Me.SendPropertyChanging()
                Me._fldTextEnabled = value
                Me.SendPropertyChanged("fldTextEnabled")
            End If
        End Set
    End Property

    <Column(Storage:="_fldTextAmount", DbType:="float", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextAmount() As Double
        Get
            Return Me._fldTextAmount
        End Get
        Set(ByVal value As Double)
            If Me._fldTextAmount <> value Then
                Me.SendPropertyChanging()
                Me._fldTextAmount = value
                Me.SendPropertyChanged("fldTextAmount")
            End If
        End Set
    End Property

    <Column(Storage:="_fldTextIntervalType", DbType:="nvarchar(10)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextIntervalType() As String
        Get
            Return Me._fldTextIntervalType
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._fldTextIntervalType, value) = False Then
                Me.SendPropertyChanging()
                Me._fldTextIntervalType = value
                Me.SendPropertyChanged("fldTextIntervalType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The 300-character limit applies to both the template and the custom text column below, so
    ''' longer values will not fit when saved.
    ''' </summary>
    <Column(Storage:="_fldTextTemplate", DbType:="nvarchar(300)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextTemplate() As String
        Get
            Return Me._fldTextTemplate
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._fldTextTemplate, value) = False Then
                Me.SendPropertyChanging()
                Me._fldTextTemplate = value
                Me.SendPropertyChanged("fldTextTemplate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a non-nullable int, so "no option" can only be written as a number such as 0, never
    ''' as Nothing.
    ''' </summary>
    <Column(Storage:="_fldTextOptionID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextOptionID() As Integer
        Get
            Return Me._fldTextOptionID
        End Get
        Set(ByVal value As Integer)
            If Me._fldTextOptionID <> value Then
                Me.SendPropertyChanging()
                Me._fldTextOptionID = value
                Me.SendPropertyChanged("fldTextOptionID")
            End If
        End Set
    End Property

    <Column(Storage:="_fldTextCustom", DbType:="nvarchar(300)", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldTextCustom() As String
        Get
            Return Me._fldTextCustom
        End Get
        Set(ByVal value As String)
            If String.Equals(Me._fldTextCustom, value) = False Then
                Me.SendPropertyChanging()
                Me._fldTextCustom = value
                Me.SendPropertyChanged("fldTextCustom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Without CanBeNull the mapping allows null here, which matches the Nullable(Of Integer)
    ''' property type.
    ''' </summary>
    <Column(Storage:="_fldEventTypeID", DbType:="int", UpdateCheck:=UpdateCheck.Never)> _
    Public Property fldEventTypeID() As Nullable(Of Integer)
        Get
            Return Me._fldEventTypeID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Nullable Equals treats two empty values as equal and an empty value as unequal to
            ' any number. Setting Nothing over Nothing raises nothing, while setting 3 over
            ' Nothing raises both events.
            If Me._fldEventTypeID.Equals(value) = False Then
                Me.SendPropertyChanging()
                Me._fldEventTypeID = value
                Me.SendPropertyChanged("fldEventTypeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This has the same role as in the portal classes: it reuses the shared empty arguments, so
    ''' listeners cannot tell which reminder field is about to change.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End Sub

    ''' <summary>
    ''' PropertyChanged reports the exact property name passed in by each setter, so renaming a
    ''' property also requires updating its string literal.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
