''' <summary>
''' One e-mail to merge: its raw subject, body and closing, the contact (ID) and office
''' (CompanyID) it is for, and the values TemplateManager puts in place of the merge keys.
''' </summary>
Public Class Template
    Public Property TemplateType As TemplateTypes
    ''' <summary>
    ''' The contact the e-mail is for.
    ''' </summary>
    Public Property ID As Integer
    Public Property CompanyID As Integer
    Public Property HTML As Boolean

    Public Property Subject As String = ""
    Public Property Body As String = ""
    Public Property Closing As String = ""

    Public Property AppointmentDetails As String = ""
    ''' <summary>
    ''' The invoices listed in the e-mail; a billing invoice e-mail needs at least one.
    ''' </summary>
    Public Property InvoiceIDs As List(Of Integer)
    Public Property PaymentID As Integer
    Public Property DocumentDetails As String = ""
    Public Property ProjectDescription As String = ""
    Public Property CurrentStatus As String = ""
    Public Property MissingInfo As String = ""
    Public Property PortalPassword As String = ""
    Public Property PortalItemLink As String = ""
    Public Property PortalWebLink As String = ""
    Public Property Message As String = ""
End Class
