' Wraps one LINQ to SQL Emails row and exposes its columns as plain properties. Nullable text
' columns read back as "", a null SentOn as Date.MinValue, and a null Category as None, so callers
' never see Nothing. Writes go straight into the wrapped row, which EmailManager then inserts or
' deletes.
Imports System.Web
Public Class Email
    ''' <summary>
    ''' The same row object is handed to the data context, so changes made through the properties
    ''' are what gets stored.
    ''' </summary>
    Public Property EmailTable As Emails


    Public Sub New()
        EmailTable = New Emails
    End Sub


    Public Property EmailID() As Integer
        Get
            Return EmailTable.EmailID
        End Get
        Set(ByVal value As Integer)
            EmailTable.EmailID = value
        End Set
    End Property

    Public Property ContactID() As Integer
        Get
            ' Reading .Value on a null ContactID throws an InvalidOperationException, unlike the
            ' other nullable columns, which fall back to a default.
            Return EmailTable.ContactID.Value
        End Get
        Set(value As Integer)
            EmailTable.ContactID = value
        End Set
    End Property

    Public Property SentFrom() As String
        Get
            Return If(EmailTable.SentFrom, "")
        End Get
        Set(ByVal value As String)
            ' Both address setters pass the value through Truncate(255) before storing it; Subject
            ' is stored as given.
            EmailTable.SentFrom = value.Truncate(255)
        End Set
    End Property

    Public Property SentTo() As String
        Get
            Return If(EmailTable.SentTo, "")
        End Get
        Set(ByVal value As String)
            EmailTable.SentTo = value.Truncate(255)
        End Set
    End Property

    Public Property SentOn() As Date
        Get
            Return If(EmailTable.SentOn, Date.MinValue)
        End Get
        Set(ByVal value As Date)
            EmailTable.SentOn = value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return If(EmailTable.Subject, "")
        End Get
        Set(ByVal value As String)
            EmailTable.Subject = value
        End Set
    End Property

    Public Property Category As EmailCategory
        Get
            ' GetValueOrDefault turns a null column into 0, which reads as None.
            Return CType(EmailTable.Category.GetValueOrDefault(), EmailCategory)
        End Get
        Set(ByVal value As EmailCategory)
            EmailTable.Category = value
        End Set
    End Property


    Public Enum EmailCategory
        None = 0
        BillingStatement = 1
    End Enum 

End Class
