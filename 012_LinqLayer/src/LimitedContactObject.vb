''' <summary>
''' A few columns of one client, as ContactManager.GetLimitedContacts pages them out of tblContacts
''' and ContactInformation.
''' </summary>
Public Class LimitedContactObject
    Public Property LimitedContactID As Integer
    Public Property LimitedContactCompanyName As String
    Public Property LimitedContactTaxEntityID As Integer
    Public Property LimitedContactOfficeID As Integer
    Public Property LimitedContactAccountNumber As String
    Public Property LimitedContactEmailAddress As String
    Public Property LimitedContactAutoReminderTextSettings As Boolean
    Public Property LimitedContactAllowAutoReminderEmails As Boolean
    Public Property LimitedContactContactTypeID As Integer
    Public Property LimitedContactEntityTypeID As Integer
    Public Property LimitedContactProfessionID As Integer
    Public Property LimitedContactAccountManagerID As Integer
End Class
