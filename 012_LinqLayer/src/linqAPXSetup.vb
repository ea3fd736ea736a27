' Data shapes for payment-method records, transaction entity info, unsynced-transaction and
' sync-flag responses, and four recurring-payment reports: successful, failing, failed and
' pending. Each report wrapper inherits APXResponseBase and carries an Item whose
' ScheduledPaymentList holds per-payment entries with identical property sets. The classes hold
' only auto-properties and no logic, and all but APXSetTransactionSyncedFlagResponse are Partial,
' so other files can add members. The four per-payment classes are distinct types despite matching
' fields, so converting between them needs a field-by-field copy.
Partial Public Class APXPaymentMethods
    Public Property customerId As String
    Public Property merchantId As String
    Public Property paymentId As String
    Public Property propayId As String
    Public Property accountNumber As String
    Public Property expiration As String
    Public Property creditCardType As String
    Public Property token As String
    Public Property tokenId As String
    ''' <summary>
    ''' inactive is an Integer rather than a Boolean like isMigrated, so any integer value can be
    ''' stored here.
    ''' </summary>
    Public Property inactive As Integer
    ''' <summary>
    ''' created/modified and createdAt/updatedAt are two independent DateTime pairs with nothing
    ''' here keeping them in step; unset values default to DateTime.MinValue.
    ''' </summary>
    Public Property created As DateTime
    Public Property modified As DateTime
    Public Property first As String
    Public Property last As String
    Public Property address1 As String
    Public Property city As String
    Public Property state As String
    Public Property phone As String
    Public Property email As String
    Public Property country As String
    Public Property zip As String
    Public Property isMigrated As Boolean
    Public Property origin As String
    Public Property createdAt As DateTime
    Public Property updatedAt As DateTime
End Class

Partial Public Class APXTransactionEntityInfo
    Public Property name As String
    Public Property entity As String
    Public Property entityId As String
End Class

Partial Public Class APXGetMerchantUnsyncedTransactionsResponse
    ''' <summary>
    ''' code is a bare Integer, and no meaning for its values is fixed in this class.
    ''' </summary>
    Public Property code As Integer
    ''' <summary>
    ''' Has no initializer, so it stays Nothing until assigned and must be checked before
    ''' enumerating.
    ''' </summary>
    Public Property unsyncedTransactions As List(Of APXTransaction)
End Class

''' <summary>
''' Not Partial, so every member of this class must be declared here.
''' </summary>
Public Class APXSetTransactionSyncedFlagResponse
    Public Property code As Integer
End Class

Partial Public Class APXSuccessfulRecurringPaymentResponse
    Inherits APXResponseBase

    ''' <summary>
    ''' With no access modifier, a property in a class defaults to Public; the shared response
    ''' fields come from APXResponseBase.
    ''' </summary>
    Property Item As SuccessfulRecurringPaymentResponse

End Class

Partial Public Class SuccessfulRecurringPaymentResponse

    ''' <summary>
    ''' Stays Nothing until assigned, so an absent list differs from an empty one.
    ''' </summary>
    Property ScheduledPaymentList As List(Of SuccessfulPaymentsResponse)

End Class
Partial Public Class SuccessfulPaymentsResponse

    ''' <summary>
    ''' Guid is a value type, so an unset identifier reads as Guid.Empty, while the String
    ''' identifiers read as Nothing.
    ''' </summary>
    Public Property ScheduleIdentifier As Guid
    Public Property ScheduleExternalId As String
    Public Property PaymentMethodId As String
    ''' <summary>
    ''' Both dates are kept as strings, so no parsing or format check happens in this class.
    ''' </summary>
    Public Property ScheduledPaymentDate As String
    Public Property PaymentDate As String
    Public Property PaymentAmount As Long
    Public Property InvoiceId As String
    Public Property TransactionHistoryId As String
    Public Property DaysFailing As Integer

End Class


Partial Public Class APXFailingRecurringPaymentResponse
    Inherits APXResponseBase

    Property Item As FailingRecurringPaymentResponse

End Class

Partial Public Class FailingRecurringPaymentResponse

    Property ScheduledPaymentList As List(Of FailingPaymentsResponse)

End Class
Partial Public Class FailingPaymentsResponse

    ''' <summary>
    ''' Same shape as SuccessfulPaymentsResponse, but a separate type.
    ''' </summary>
    Public Property ScheduleIdentifier As Guid
    Public Property ScheduleExternalId As String
    Public Property PaymentMethodId As String
    Public Property ScheduledPaymentDate As String
    Public Property PaymentDate As String
    Public Property PaymentAmount As Long
    Public Property InvoiceId As String
    Public Property TransactionHistoryId As String
    Public Property DaysFailing As Integer

End Class


Partial Public Class APXFailedRecurringPaymentResponse
    Inherits APXResponseBase

    Property Item As FailedRecurringPaymentResponse

End Class

Partial Public Class FailedRecurringPaymentResponse

    Property ScheduledPaymentList As List(Of FailedPaymentsResponse)

End Class
Partial Public Class FailedPaymentsResponse

    Public Property ScheduleIdentifier As Guid
    Public Property ScheduleExternalId As String
    Public Property PaymentMethodId As String
    Public Property ScheduledPaymentDate As String
    Public Property PaymentDate As String
    Public Property PaymentAmount As Long
    Public Property InvoiceId As String
    Public Property TransactionHistoryId As String
    Public Property DaysFailing As Integer

End Class


Partial Public Class APXPendingRecurringPaymentResponse
    Inherits APXResponseBase

    Property Item As PendingRecurringPaymentResponse

End Class

Partial Public Class PendingRecurringPaymentResponse

    Property ScheduledPaymentList As List(Of PendingPaymentsResponse)

End Class
Partial Public Class PendingPaymentsResponse

    Public Property ScheduleIdentifier As Guid
    Public Property ScheduleExternalId As String
    Public Property PaymentMethodId As String
    Public Property ScheduledPaymentDate As String
    Public Property PaymentDate As String
    Public Property PaymentAmount As Long
    Public Property InvoiceId As String
    Public Property TransactionHistoryId As String
    Public Property DaysFailing As Integer

End Class
