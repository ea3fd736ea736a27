''' <summary>
''' Where a document stands on a client portal.
''' </summary>
Public Enum PortalStatus
    NoStatus = 0
    UploadComplete = 1
    UploadFailed = 2
End Enum

Namespace Global.PortalService.ServiceModel

    ''' <summary>
    ''' Describes an e-signature status: its display text and its precedence. A notification only
    ''' replaces the stored status with one of higher precedence (0 always replaces).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public Class WorkSpaceESignStatusInformation
        Inherits Attribute
        Public Property Description As String
        Public Property Precedence As Integer

        Public Sub New(description As String, precedence As Integer)
            Me.Description = description
            Me.Precedence = precedence
        End Sub
    End Class

    ''' <summary>
    ''' An e-signature request's status as the portal reports it (job parameter esignature_status).
    ''' </summary>
    Public Enum ESignStatus
        <WorkSpaceESignStatusInformation("Partially Signed", 0)> PartiallySigned = 1
        <WorkSpaceESignStatusInformation("Expired", 2)> Expired = 2
        <WorkSpaceESignStatusInformation("Declined", 3)> Declined = 3
        <WorkSpaceESignStatusInformation("Inactive", 4)> Inactive = 4
        <WorkSpaceESignStatusInformation("Signed", 5)> Downloaded = 5
    End Enum

    ''' <summary>
    ''' One person's action on an e-signature request (viewed, consented, signed, declined, e-mailed),
    ''' as the portal sends it in JSON.
    ''' </summary>
    Public Class ESignatureUserActionObject
        Public Property FullName As String
        Public Property Email As String
        Public Property [Date] As DateTime
    End Class

End Namespace
