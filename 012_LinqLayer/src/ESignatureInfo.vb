' Maps each row of a LINQ to SQL table named after the class to one e-signature record, with one
' private field per column. The Column attributes name those fields as Storage, so LINQ to SQL
' writes loaded values straight into the fields and the setters do not run while rows load. Every
' setter follows the same pattern: it compares the new value with the stored one and, only on a
' real change, raises PropertyChanging, stores the value, then raises PropertyChanged with the
' property name. A DataContext tracking the object relies on that order to keep original values
' and to detect which entities need an UPDATE.
Imports System.ComponentModel
Imports System.Data.Linq.Mapping

<Table()> _
Public Class ESignatureInfo
        Implements INotifyPropertyChanging, INotifyPropertyChanged
    ''' <summary>
    ''' One shared instance is passed with every PropertyChanging event, so a set does not allocate
    ''' new arguments. Its property name is empty, so a Changing handler learns only that some
    ''' property of this object is about to change, not which one; the name arrives later with
    ''' PropertyChanged.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Stays 0 on a new object until SubmitChanges inserts the row and LINQ to SQL reads the
    ''' database-generated key back into this field.
    ''' </summary>
    Private _ID As Integer
    ''' <summary>
    ''' The Integer?, Boolean? and DateTime? fields map nullable columns: Nothing is written as
    ''' database NULL, and a NULL read from the row comes back as Nothing rather than 0, False or a
    ''' default date.
    ''' </summary>
    Private _ContactID As Integer?
    Private _DocumentID As Integer?
    Private _DocumentYear As Integer?
    Private _DocumentCategoryID As Integer?
    Private _DocumentProjectID As Integer?
    Private _ESignatureID As Integer?
    Private _ESignatureStatus As Integer?
    Private _SentDate As DateTime?
    Private _DocumentName As String
    Private _LastNotificationDate As DateTime?

    Private _ContactName As String
    Private _Declined As Boolean?
    Private _EmailSent As Boolean?
    Private _DeclinedReason As String
    Private _DeclinedTime As DateTime?
    Private _SignedBy As String
    Private _ViewedBy As String
    Private _Consented As String
    Private _Inactive As Boolean?
    Private _Expired As Boolean?
    Private _DeclinedBy As String
    Private _Completed As Boolean?
    Private _EmailedTo As String
    Private _SignerCount As Integer?
    Private _SignedDocumentID As Integer?
    Private _SentBy As Integer?
    Private _FormLetterID As Integer?
    Private _ESignTemplateID As Integer?
    Private _Hidden As Boolean?

    ''' <summary>
    ''' LINQ to SQL needs a public parameterless constructor to create an instance for each row it
    ''' materializes before filling the storage fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' IsPrimaryKey makes ID the key the DataContext uses to identify this object and address its
    ''' row. IsDbGenerated leaves it out of INSERT and refreshes it from the database after
    ''' SubmitChanges.
    ''' </summary>
    <Column(Storage:="_ID", DbType:="int", IsPrimaryKey:=True, IsDbGenerated:=True, UpdateCheck:=UpdateCheck.Never)>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(value As Integer)
            ' Plain value comparison, because ID is not nullable. Assigning the value already
            ' held, for example 0 to a new object, raises no events, so the entity is not marked
            ' as changed.
            If ((Me._ID = value) _
                        = False) Then
                ' PropertyChanging must fire before the field is overwritten. The change tracker
                ' copies the entity's original values when it sees this event, so raising it after
                ' the assignment would record the new value as the original and the edit would not
                ' be detected.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UpdateCheck.Never leaves this column out of the WHERE clause LINQ to SQL builds for
    ''' optimistic concurrency. A change made to it in the database since the row was read therefore
    ''' does not make SubmitChanges report a conflict. Every other column in this class has the same
    ''' setting except ContactName.
    ''' </summary>
    <Column(Storage:="_ContactID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ContactID() As Integer?
        Get
            Return Me._ContactID
        End Get
        Set(value As Integer?)
            ' Nullable Equals treats two Nothing values as equal and Nothing against any value as
            ' unequal. Setting Nothing to 5 raises both events; setting 5 again raises none.
            If (Me._ContactID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ContactID = value
                Me.SendPropertyChanged("ContactID")
            End If
        End Set
    End Property

    <Column(Storage:="_DocumentID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentID() As Integer?
        Get
            Return Me._DocumentID
        End Get
        Set(value As Integer?)
            If (Me._DocumentID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DocumentID = value
                Me.SendPropertyChanged("DocumentID")
            End If
        End Set
    End Property

    <Column(Storage:="_DocumentYear", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentYear() As Integer?
        Get
            Return Me._DocumentYear
        End Get
        Set(value As Integer?)
            If (Me._DocumentYear.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DocumentYear = value
                Me.SendPropertyChanged("DocumentYear")
            End If
        End Set
    End Property

    <Column(Storage:="_DocumentCategoryID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentCategoryID() As Integer?
        Get
            Return Me._DocumentCategoryID
        End Get
        Set(value As Integer?)
            If (Me._DocumentCategoryID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DocumentCategoryID = value
                Me.SendPropertyChanged("DocumentCategoryID")
            End If
        End Set
    End Property

    <Column(Storage:="_DocumentProjectID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentProjectID() As Integer?
        Get
            Return Me._DocumentProjectID
        End Get
        Set(value As Integer?)
            If (Me._DocumentProjectID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DocumentProjectID = value
                Me.SendPropertyChanged("DocumentProjectID")
            End If
        End Set
    End Property

    <Column(Storage:="_ESignatureID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ESignatureID() As Integer?
        Get
            Return Me._ESignatureID
        End Get
        Set(value As Integer?)
            If (Me._ESignatureID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ESignatureID = value
                Me.SendPropertyChanged("ESignatureID")
            End If
        End Set
    End Property

    <Column(Storage:="_ESignatureStatus", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ESignatureStatus() As Integer?
        Get
            Return Me._ESignatureStatus
        End Get
        Set(value As Integer?)
            If (Me._ESignatureStatus.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ESignatureStatus = value
                Me.SendPropertyChanged("ESignatureStatus")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mapped to SQL datetime, so the value read back has that type's precision, not the full tick
    ''' precision of a DateTime.
    ''' </summary>
    <Column(Storage:="_SentDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
    Public Property SentDate() As DateTime?
        Get
            Return Me._SentDate
        End Get
        Set(value As DateTime?)
            ' DateTime equality compares ticks only and ignores Kind, so reassigning the same
            ' instant with a different Kind counts as no change and raises no events.
            If (Me._SentDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SentDate = value
                Me.SendPropertyChanged("SentDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter does not check length; the 1024-character limit of nvarchar(1024) applies only
    ''' when the value reaches the database.
    ''' </summary>
    <Column(Storage:="_DocumentName", DbType:="nvarchar(1024)", UpdateCheck:=UpdateCheck.Never)>
    Public Property DocumentName() As String
        Get
            Return Me._DocumentName
        End Get
        Set(value As String)
            ' Shared String.Equals accepts Nothing on either side and compares ordinally and
            ' case-sensitively. Changing "abc" to "ABC" counts as a change and is written, while
            ' Nothing to Nothing raises no events.
            If (String.Equals(Me._DocumentName, value) = False) Then
                Me.SendPropertyChanging()
                Me._DocumentName = value
                Me.SendPropertyChanged("DocumentName")
            End If
        End Set
    End Property
    <Column(Storage:="_LastNotificationDate", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
    Public Property LastNotificationDate() As DateTime?
        Get
            Return Me._LastNotificationDate
        End Get
        Set(value As DateTime?)
            If (Me._LastNotificationDate.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._LastNotificationDate = value
                Me.SendPropertyChanged("LastNotificationDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the only column here without UpdateCheck.Never, so it takes the default check. Its
    ''' value as originally read is compared in the WHERE clause of UPDATE and DELETE. If
    ''' ContactName was changed in the database meanwhile, SubmitChanges reports a change conflict
    ''' for this entity.
    ''' </summary>
    <Column(Storage:="_ContactName", DbType:="nvarchar(1024)")>
    Public Property ContactName() As String
        Get
            Return Me._ContactName
        End Get
        Set(value As String)
            If (String.Equals(Me._ContactName, value) = False) Then
                Me.SendPropertyChanging()
                Me._ContactName = value
                Me.SendPropertyChanged("ContactName")
            End If
        End Set
    End Property

    <Column(Storage:="_Declined", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Declined() As Boolean?
        Get
            Return Me._Declined
        End Get
        Set(value As Boolean?)
            If (Me._Declined.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Declined = value
                Me.SendPropertyChanged("Declined")
            End If
        End Set
    End Property

    <Column(Storage:="_EmailSent", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property EmailSent() As Boolean?
        Get
            Return Me._EmailSent
        End Get
        Set(value As Boolean?)
            If (Me._EmailSent.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._EmailSent = value
                Me.SendPropertyChanged("EmailSent")
            End If
        End Set
    End Property

    <Column(Storage:="_DeclinedReason", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property DeclinedReason() As String
        Get
            Return Me._DeclinedReason
        End Get
        Set(value As String)
            If (String.Equals(Me._DeclinedReason, value) = False) Then
                Me.SendPropertyChanging()
                Me._DeclinedReason = value
                Me.SendPropertyChanged("DeclinedReason")
            End If
        End Set
    End Property

    <Column(Storage:="_DeclinedTime", DbType:="datetime", UpdateCheck:=UpdateCheck.Never)>
    Public Property DeclinedTime() As DateTime?
        Get
            Return Me._DeclinedTime
        End Get
        Set(value As DateTime?)
            If (Me._DeclinedTime.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DeclinedTime = value
                Me.SendPropertyChanged("DeclinedTime")
            End If
        End Set
    End Property

    <Column(Storage:="_SignedBy", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property SignedBy() As String
        Get
            Return Me._SignedBy
        End Get
        Set(value As String)
            If (String.Equals(Me._SignedBy, value) = False) Then
                Me.SendPropertyChanging()
                Me._SignedBy = value
                Me.SendPropertyChanged("SignedBy")
            End If
        End Set
    End Property

    <Column(Storage:="_ViewedBy", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property ViewedBy() As String
        Get
            Return Me._ViewedBy
        End Get
        Set(value As String)
            If (String.Equals(Me._ViewedBy, value) = False) Then
                Me.SendPropertyChanging()
                Me._ViewedBy = value
                Me.SendPropertyChanged("ViewedBy")
            End If
        End Set
    End Property

    <Column(Storage:="_Consented", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property Consented() As String
        Get
            Return Me._Consented
        End Get
        Set(value As String)
            If (String.Equals(Me._Consented, value) = False) Then
                Me.SendPropertyChanging()
                Me._Consented = value
                Me.SendPropertyChanged("Consented")
            End If
        End Set
    End Property

    <Column(Storage:="_Inactive", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Inactive() As Boolean?
        Get
            Return Me._Inactive
        End Get
        Set(value As Boolean?)
            If (Me._Inactive.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Inactive = value
                Me.SendPropertyChanged("Inactive")
            End If
        End Set
    End Property

    <Column(Storage:="_Expired", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Expired() As Boolean?
        Get
            Return Me._Expired
        End Get
        Set(value As Boolean?)
            If (Me._Expired.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Expired = value
                Me.SendPropertyChanged("Expired")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No DbType is given, so LINQ to SQL infers the SQL type from the String property type rather
    ''' than from an explicit declaration like the other string columns have.
    ''' </summary>
    <Column(Storage:="_DeclinedBy", UpdateCheck:=UpdateCheck.Never)>
    Public Property DeclinedBy() As String
        Get
            Return Me._DeclinedBy
        End Get
        Set(value As String)
            If (String.Equals(Me._DeclinedBy, value) = False) Then
                Me.SendPropertyChanging()
                Me._DeclinedBy = value
                Me.SendPropertyChanged("DeclinedBy")
            End If
        End Set
    End Property

    <Column(Storage:="_Completed", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Completed() As Boolean?
        Get
            Return Me._Completed
        End Get
        Set(value As Boolean?)
            If (Me._Completed.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Completed = value
                Me.SendPropertyChanged("Completed")
            End If
        End Set
    End Property

    <Column(Storage:="_EmailedTo", DbType:="nvarchar(max)", UpdateCheck:=UpdateCheck.Never)>
    Public Property EmailedTo() As String
        Get
            Return Me._EmailedTo
        End Get
        Set(value As String)
            If (String.Equals(Me._EmailedTo, value) = False) Then
                Me.SendPropertyChanging()
                Me._EmailedTo = value
                Me.SendPropertyChanged("EmailedTo")
            End If
        End Set
    End Property

    <Column(Storage:="_SignerCount", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property SignerCount() As Integer?
        Get
            Return Me._SignerCount
        End Get
        Set(value As Integer?)
            If (Me._SignerCount.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SignerCount = value
                Me.SendPropertyChanged("SignerCount")
            End If
        End Set
    End Property

    <Column(Storage:="_SignedDocumentID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property SignedDocumentID() As Integer?
        Get
            Return Me._SignedDocumentID
        End Get
        Set(value As Integer?)
            If (Me._SignedDocumentID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SignedDocumentID = value
                Me.SendPropertyChanged("SignedDocumentID")
            End If
        End Set
    End Property

    <Column(Storage:="_SentBy", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property SentBy() As Integer?
        Get
            Return Me._SentBy
        End Get
        Set(value As Integer?)
            If (Me._SentBy.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SentBy = value
                Me.SendPropertyChanged("SentBy")
            End If
        End Set
    End Property

    <Column(Storage:="_FormLetterID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property FormLetterID() As Integer?
        Get
            Return Me._FormLetterID
        End Get
        Set(value As Integer?)
            If (Me._FormLetterID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._FormLetterID = value
                Me.SendPropertyChanged("FormLetterID")
            End If
        End Set
    End Property
    <Column(Storage:="_ESignTemplateID", DbType:="int", UpdateCheck:=UpdateCheck.Never)>
    Public Property ESignTemplateID() As Integer?
        Get
            Return Me._ESignTemplateID
        End Get
        Set(value As Integer?)
            If (Me._ESignTemplateID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ESignTemplateID = value
                Me.SendPropertyChanged("ESignTemplateID")
            End If
        End Set
    End Property
    <Column(Storage:="_Hidden", DbType:="bit", UpdateCheck:=UpdateCheck.Never)>
    Public Property Hidden() As Boolean?
        Get
            Return Me._Hidden
        End Get
        Set(value As Boolean?)
            If (Me._Hidden.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Hidden = value
                Me.SendPropertyChanged("Hidden")
            End If
        End Set
    End Property
    ''' <summary>
    ''' These are the interface events that a DataContext and data-binding clients subscribe to. VB
    ''' exposes their handler lists as the hidden fields PropertyChangingEvent and
    ''' PropertyChangedEvent, which the two Send methods test.
    ''' </summary>
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Called by each setter before it stores the new value. It is Overridable, so a derived class
    ''' can hook into every change at one place.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        ' Testing the hidden event field skips RaiseEvent when nothing subscribes, for example on
        ' an object that was never attached to a DataContext.
        If ((Me.PropertyChangingEvent Is Nothing) = False) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Called by each setter after the store, with the exact property name that binding clients use
    ''' to refresh one field. A name that does not match the property would leave them showing the
    ''' old value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        ' The check avoids creating a new PropertyChangedEventArgs on every set when no handler is
        ' attached.
        If ((Me.PropertyChangedEvent Is Nothing) = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
