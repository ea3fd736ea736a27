Imports Xunit

''' <summary>
''' E-mail templates: an office's standard templates are made from the built-in wording the first time
''' they are asked for (the reminder engine and the billing e-mails read them) and saved.
''' </summary>
Public Class EmailTemplateTests

    <Fact>
    Public Sub AnOfficeGetsEveryStandardTemplateOnce()
        StandIn.Use()
        Try
            Dim officeID As Integer = StandIn.NewID()
            Dim kinds As Integer = [Enum].GetValues(GetType(TemplateTypes)).Length
            Using templates As New EmailTemplateManager(officeID, EmailTemplateManager.TemplateType.Standard)
                Assert.Equal(kinds, templates.Count)
                Dim payNow = templates.Single(Function(t) t.StandardTemplateID = TemplateTypes.BillingAPXEmailInvoice)
                Assert.Contains(EmailTemplateManager.PAYNOWLINKKEY, payNow.EmailBodyHTML)
            End Using
            Using again As New EmailTemplateManager(officeID, EmailTemplateManager.TemplateType.Standard)
                Assert.Equal(kinds, again.Count)
            End Using
            Assert.Equal(kinds, Utility.DCount("*", "tblEmailTemplates", "fldOfficeID = " & officeID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AGivenRecipientIsKeptWhenAnEmployeeIsResolved()
        StandIn.Use()
        Try
            Dim staff As New tblEmployee With {.fldEmailAddress = "staff@example.com"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblEmployees.InsertOnSubmit(staff)
                db.SubmitChanges()
            End Using
            Dim data As New TemplateData
            data.Add(TemplateData.EmailTo_Key, "office@example.com")

            data.ResolveIDType(staff.fldEmployeeID, TemplateData.EmployeeID_Key)

            Assert.Equal("office@example.com", data(TemplateData.EmailTo_Key))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnAssignedLetterheadIsStoredForTheContactsOffice()
        StandIn.Use()
        Try
            Dim companyID As Integer = StandIn.NewID()
            Dim client As New tblContact With {.fldCompanyName = "Letter client", .fldCompanyID = companyID}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblMyCompanyInfos.InsertOnSubmit(New tblMyCompanyInfo With {.fldCompanyID = companyID})
                db.tblContacts.InsertOnSubmit(client)
                db.SubmitChanges()
            End Using
            Dim letter As New FormLetterTemplate With {.ContactID = client.fldContactID}

            letter.LetterheadGraphic = New Drawing.Bitmap(3, 2)

            Dim stored As Drawing.Image = letter.LetterheadGraphic
            Assert.NotNull(stored)
            Assert.Equal(New Drawing.Size(3, 2), stored.Size)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub
End Class
