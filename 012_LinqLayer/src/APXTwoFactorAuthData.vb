' Holds a flag for disabled two-factor checks, a phone number, and a secret question and answer.
Imports System.Xml.Serialization

Public Class APXTwoFactorAuthData
    Public Property IsTFADisabled() As Boolean
    Public Property PhoneNumber() As String
    Public Property SecretQuestion() As String
    Public Property SecretAnswer() As String
End Class
