''' <summary>
''' The client whose contacts' time cards TimeCardManager.GetTimeCards collects: every contact
''' billed to this one.
''' </summary>
Public Class Client
    Public Property tblContact As tblContact
End Class

''' <summary>
''' The contact a time card is linked to, as GetTimeCards receives it.
''' </summary>
Public Class TimeCardContact
End Class
