Imports Xunit

''' <summary>
''' The audit trail: an entry written with its changed values is read back with the same values.
''' </summary>
Public Class AuditTrailTests

    <Fact>
    Public Sub AnAuditedValueKeepsItsApostrophe()
        StandIn.Use()
        Try
            Dim objectName As String = "tblContact" & StandIn.NewID()
            Dim entry As New AuditData With {.Object = objectName, .ObjectID = 1, .AuditType = AuditCore.enAuditType.Delete, .AuditedBy = 1, .AuditDate = Date.Today}
            entry.CreateXML("fldCompanyName", "O'Brien", Nothing)
            entry.Save()

            Dim history = New AuditCore.AuditCore().GetObjectDeletedItemsByAuditDate(objectName, Date.Today.ToString, Date.Today.ToString)
            Assert.Equal("O'Brien", Assert.Single(history.AuditItems).AuditData.Element("f").Element("o").Value)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
