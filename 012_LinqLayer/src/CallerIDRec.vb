''' <summary>
''' A plain record holding a contact's ContactID and AltContactID, a FamilyInfoID, and a phone
''' number with its ContactCallerIndex.NumberType. Each property only reads or writes its backing
''' field, with no checks.
''' </summary>
Public Class CallerIDRec
    Private _ContactID As Integer
    Private _AltContactID As Integer
    Private _FamilyInfoID As Integer
    Private _PhoneNumber As String
    Private _PhoneNumberType As ContactCallerIndex.NumberType


    Public Property ContactID As Integer
        Get
            Return Me._ContactID
        End Get
        Set(ByVal Value As Integer)
            Me._ContactID = Value
        End Set
    End Property

    Public Property AltContactID As Integer
        Get
            Return Me._AltContactID
        End Get
        Set(ByVal Value As Integer)
            Me._AltContactID = Value
        End Set
    End Property

    Public Property FamilyInfoID As Integer
        Get
            Return Me._FamilyInfoID
        End Get
        Set(ByVal Value As Integer)
            Me._FamilyInfoID = Value
        End Set
    End Property

    ''' <summary>
    ''' The number is stored exactly as given, including Nothing or any formatting, so callers that
    ''' compare numbers must handle that themselves.
    ''' </summary>
    Public Property PhoneNumber As String
        Get
            Return Me._PhoneNumber
        End Get
        Set(ByVal Value As String)
            Me._PhoneNumber = Value
        End Set
    End Property

    Public Property PhoneNumberType As ContactCallerIndex.NumberType
        Get
            Return Me._PhoneNumberType
        End Get
        Set(ByVal Value As ContactCallerIndex.NumberType)
            Me._PhoneNumberType = Value
        End Set
    End Property
End Class
