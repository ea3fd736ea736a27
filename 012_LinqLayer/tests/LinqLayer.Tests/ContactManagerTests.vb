Imports Xunit

''' <summary>
''' Loading contacts (a company's current clients; the service's contact repository loads through the
''' same manager) and saving a changed one.
''' </summary>
Public Class ContactManagerTests

    <Fact>
    Public Sub ACompanysCurrentContactsLoad()
        StandIn.Use()
        Try
            Dim companyID As Integer = StandIn.NewID()
            Dim clients = {New tblContact With {.fldCompanyName = "Client", .fldCurrent = True, .fldCompanyID = companyID},
                           New tblContact With {.fldCompanyName = "Second client", .fldCurrent = True, .fldCompanyID = companyID}}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertAllOnSubmit(clients)
                db.tblContacts.InsertAllOnSubmit({
                    New tblContact With {.fldCompanyName = "Former client", .fldCurrent = False, .fldCompanyID = companyID},
                    New tblContact With {.fldCompanyName = "Other office", .fldCurrent = True, .fldCompanyID = companyID + 1}})
                db.SubmitChanges()
            End Using

            Using contacts As New ContactManager(True, companyID)
                Assert.Equal(clients.Select(Function(c) c.fldContactID).OrderBy(Function(id) id), contacts.Select(Function(c) c.ContactID).OrderBy(Function(id) id))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ACompanysContactNamesInEveryStateLoad()
        StandIn.Use()
        Try
            Dim companyID As Integer = StandIn.NewID()
            Dim clients = {New tblContact With {.fldCompanyName = "Client", .fldCurrent = True, .fldCompanyID = companyID, .fldContactTypeID = 1},
                           New tblContact With {.fldCompanyName = "Former client", .fldCurrent = False, .fldCompanyID = companyID, .fldContactTypeID = 1}}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertAllOnSubmit(clients)
                db.SubmitChanges()
            End Using

            Using names As New ContactNameManager(ContactNameManager.ClientState.DontCare, companyID, True)
                Assert.Equal(clients.Select(Function(c) c.fldContactID).OrderBy(Function(id) id), names.Select(Function(n) n.ContactID).OrderBy(Function(id) id))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ARefreshedContactNameKeepsItsContact()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Refreshed", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using names As New ContactNameManager(row.fldContactID)
                names.RefreshItem(row.fldContactID)
                Assert.Equal("Refreshed", Assert.Single(names).Name)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AContactsChangeIsSaved()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Portal client", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            For Each taxEntityID In {4711, 4712}
                Using contacts As New ContactManager(row.fldContactID, ContactManager.ID_Type.ContactID, -1)
                    Dim c As Contact = Assert.Single(contacts)
                    c.TaxEntityID = taxEntityID
                    contacts.Save(c)
                End Using
            Next
            Assert.Equal(4712, CInt(Utility.DLookup("TaxEntityID", "tblContacts", "fldContactID = " & row.fldContactID)))
            ' the first save gives the contact its ContactInformation row, the second finds it
            Assert.Equal(1, Utility.DCount("*", "ContactInformation", "ContactID = " & row.fldContactID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ARefusedChangeOfAContactIsNotTakenAsSaved()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Refused change", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
                db.ContactInformations.InsertOnSubmit(New ContactInformation With {.ContactID = row.fldContactID})
                db.SubmitChanges()
            End Using

            Using contacts As New ContactManager(row.fldContactID, ContactManager.ID_Type.ContactID, -1)
                Dim c As Contact = Assert.Single(contacts)
                ' the custom column holds 50 characters: SQL Server refuses the change
                c.Custom1 = New String("x"c, 60)
                Assert.Throws(Of SqlClient.SqlException)(Sub() contacts.Save(c))
                Assert.True(c.HasChanged)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnAddedAlternateNameIsSavedOnceBesideTheContact()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldFirstName = "Ann", .fldLastName = "Lee", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using names As New IndividualContactNameManager
                Dim contactNames = names.GetFiltered(row.fldContactID)
                contactNames.AddNew(row.fldContactID, IndividualContactName.ContactType.Alternate).FirstName = "Bob"
                contactNames.Save()
            End Using
            ' the contact's own name stays in tblContacts
            Assert.Equal(1, Utility.DCount("*", "tblAltContacts", "fldContactID = " & row.fldContactID))
            Assert.Equal("Bob", CStr(Utility.DLookup("fldFirstName", "tblAltContacts", "fldContactID = " & row.fldContactID)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnExtensionTypedAfterTheNumberIsSplitOff()
        Dim c As New Contact(New tblContact)
        c.WorkPhoneString = "555-1234x12"
        Assert.Equal("555-1234", c.WorkPhone)
        Assert.Equal("12", c.WorkExtension)
    End Sub

    <Fact>
    Public Sub ACustomExportColumnTakesItsLabel()
        Assert.Equal("Region", Utility.ne("Region", "Custom1"))
    End Sub

    <Fact>
    Public Sub SetFlagTogglesTheEntryOfAPropertyTheContactHolds()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Flagged"}
            row.ContactInformations.Add(New ContactInformation)
            Using properties As New ContactPropertyManager(New Contact(row))
                Dim entry = properties.fLDInfoList.Single(Function(p) p.PropertyName IsNot Nothing AndAlso p.PropertyName.Name = "CompanyName")
                Assert.Same(entry, properties.SetFlag("CompanyName"))
                Assert.True(entry.Selected)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AContactsTotalsSettingSourceLoadsAsStored()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Totals source", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using
            Utility.RunSQL("INSERT INTO ContactInformation (ContactID, AlwaysPrintAmountInTotalsSource) VALUES (@p0, 2)", New SqlClient.SqlParameter("@p0", row.fldContactID))

            Using contacts As New ContactManager(row.fldContactID, ContactManager.ID_Type.ContactID, -1)
                Assert.Equal(2, Assert.Single(contacts).AlwaysPrintAmountInTotalsSource)
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyDateLeavesAQueuedUpdatesDateAsItWas()
        Dim update As New ContactUpdate
        update.DOI = #1/2/2020#
        update.DOI = Nothing
        Assert.Equal(#1/2/2020#, update.DOI.Value)
    End Sub

    <Fact>
    Public Sub LimitedContactsLoadWhenAClientHasNoInformationRow()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "No information row", .fldCurrent = True}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Dim load = Task.Run(Function() ContactManager.GetLimitedContacts(""))
            Assert.True(load.Wait(TimeSpan.FromSeconds(60)))
            Assert.DoesNotContain(load.Result, Function(x) x.LimitedContactID = row.fldContactID)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ANewContactGetsItsOfficesTaxRegion()
        StandIn.Use()
        Try
            Dim companyID As Integer = StandIn.NewID()
            Utility.RunSQL("INSERT INTO tblMyCompanyInfo2 (fldCompanyID, DefaultTaxRegionID) VALUES (@p0, 77)", New SqlClient.SqlParameter("@p0", companyID))
            Dim row As New tblContact With {.fldCompanyName = "Other office's client", .fldCurrent = True, .fldCompanyID = companyID}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using contacts As New ContactManager(row.fldContactID, ContactManager.ID_Type.ContactID, -1)
                contacts.Save(Assert.Single(contacts))
            End Using
            Assert.Equal(77, CInt(Utility.DLookup("TaxRegionID", "ContactInformation", "ContactID = @p0", New SqlClient.SqlParameter("@p0", row.fldContactID))))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
