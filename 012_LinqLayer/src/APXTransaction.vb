''' <summary>
''' Holds one transaction record as plain properties with no logic. The amount fields (amount, fees,
''' surchargeFee and originalAmount) and modified are strings. created, createdAt and updatedAt are
''' non-nullable Date values, so they read as Date.MinValue when never set. feeDate, fundDate,
''' refundDate and isCreditCard are nullable and stay Nothing when absent.
''' </summary>
Public Class APXTransaction
    Public Property transactionId As String
    Public Property payment As String
    Public Property created As Date
    Public Property status As String
    Public Property modified As String
    Public Property modifier As String
    Public Property amount As String
    Public Property ipCreated As String
    Public Property paymentMethodId As String
    Public Property invoiceId As String
    Public Property isMigrated As Boolean
    Public Property isTrustTransaction As Boolean
    Public Property origin As String
    Public Property confirmationNumber As String
    Public Property merchantId As String
    ''' <summary>
    ''' Nested object that stays Nothing unless assigned, so readers must check it before use.
    ''' </summary>
    Public Property entityInfo As APXTransactionEntityInfo
    Public Property merchantAccountId As String
    Public Property fees As String
    Public Property isRecurringPayment As Boolean
    Public Property failureMessage As String
    Public Property isPmSynced As Boolean
    Public Property feeDate As Date?
    Public Property fundDate As Date?
    Public Property refundProgress As String
    Public Property refundDate As Date?
    Public Property sweepProcessed As Boolean
    Public Property createdAt As Date
    Public Property updatedAt As Date
    Public Property paymentMethodType As String
    Public Property isCreditCard As Boolean?
    Public Property paymentScheduleDescription As String
    Public Property paymentScheduleType As String
    Public Property payerId As String
    Public Property payNowTokenId As String
    Public Property transferSurcharge As Boolean
    Public Property surchargeFee As String
    Public Property originalAmount As String
End Class
