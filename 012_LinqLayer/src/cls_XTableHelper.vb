''' <summary>
''' Builds one audit record as XML and writes it to the AuditData table. Each call to CreateXML adds
''' or updates one field change under a root b element, so call it for every changed field before
''' Save, which stores the record with the current computer and login IDs.
''' </summary>
Public Class AuditData
    Public Property ObjectID As Integer
    Public Property [Object] As String
    Public Property AuditType As AuditCore.enAuditType
    Public Property AuditedBy As Integer
    Public Property AuditDate As DateTime
    Public Property AuditData As XElement


    Public Sub New()
        AuditData = New XElement("b", New XAttribute("App", "WorkSpace"))
    End Sub
    Public Sub Save()
        ' Single quotes in the text values are doubled so they fit inside the quoted SQL literals,
        ' and AuditType is stored as its integer value.
        ScalarConnection.RunSQL(String.Format("INSERT INTO AuditData (Object, ObjectID, AuditType, AuditedBy, AuditDate, AuditData, ComputerID, ComputerLoginNameID) VALUES ('{0}', {1}, {2}, {3}, '{4}', '{5}', {6}, {7})", _
                                Replace(Me.Object, "'", "''"), Me.ObjectID, Convert.ToInt32(Me.AuditType), Me.AuditedBy, Me.AuditDate, Replace(Me.AuditData.ToString, "'", "''"), Utility.ComputerNameID, Utility.ComputerLoginNameID))
    End Sub

    Public Sub CreateXML(ByVal fieldName As String, ByVal oldValue As String, ByVal newValue As String)
        Dim e As XElement = Nothing
        ' A repeated field keeps its first old value and replaces only the new one, so changes A
        ' to B and then B to C record o=A, n=C.
        For Each x In AuditData.Elements
            If x.Name = "f" AndAlso x.Attribute("n").Value = fieldName Then
                e = x
                Exit For
            End If
        Next

        If e Is Nothing Then
            e = New XElement("f")
            e.Add(New XAttribute("n", fieldName))
            e.Add(New XElement("o", Utility.nz(oldValue, "NULL")))
            e.Add(New XElement("n", Utility.nz(newValue, "NULL")))
            AuditData.Add(e)
        Else
            e.Element("n").SetValue(Utility.nz(newValue, "NULL"))
        End If
    End Sub
End Class

Public Interface IAuditable
    ReadOnly Property Table As String
    Property ObjectID As Integer
    Property ReferenceID As Integer
End Interface
