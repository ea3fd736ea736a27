Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' An update step run by name (DatabaseUpdate.RunCustomQueries) on the installed database. Needs the
''' SQL Server stand-in, as DatabaseInstallTests.
''' </summary>
Public Class DatabaseUpdateStepTests

    <Fact>
    Public Sub CrossLinkedCardLosesOnlyTheOtherContactsProject()
        StandIn.Use()
        Try
            Dim own As New tblContact With {.fldCompanyName = "Project owner", .fldCurrent = True}
            Dim other As New tblContact With {.fldCompanyName = "Other client", .fldCurrent = True}
            Dim kept, crossed As tblTimeCard
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertAllOnSubmit({own, other})
                db.SubmitChanges()
                Dim project As New tblProject With {.fldProjectContactID = own.fldContactID}
                db.tblProjects.InsertOnSubmit(project)
                db.SubmitChanges()
                kept = New tblTimeCard With {.fldTimeCardContactID = own.fldContactID, .fldTimeCardProjectID = project.fldProjectID, .fldStatusID = 7}
                crossed = New tblTimeCard With {.fldTimeCardContactID = other.fldContactID, .fldTimeCardProjectID = project.fldProjectID, .fldStatusID = 7}
                db.tblTimeCards.InsertAllOnSubmit({kept, crossed})
                db.SubmitChanges()
            End Using

            Using update As New DatabaseUpdate(True, True)
                update.RunCustomQueries("{FixCrossLinkedTimeCardProjects}")
            End Using

            Dim card = Function(c As tblTimeCard, field As String) CInt(Utility.DLookup(field, "tblTimeCard", "fldTimeCardID = @p0", New SqlParameter("@p0", c.fldTimeCardID)))
            Assert.Equal(kept.fldTimeCardProjectID, card(kept, "fldTimeCardProjectID"))
            Assert.Equal(7, card(kept, "fldStatusID"))
            Assert.Equal(0, card(crossed, "fldTimeCardProjectID"))
            Assert.Equal(0, card(crossed, "fldStatusID"))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub FixCountriesKeepsTheFirstOfADuplicatedCountry()
        StandIn.Use()
        Try
            Dim name As String = "Country " & StandIn.NewID()
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.valTblCountries.InsertAllOnSubmit({New valTblCountry With {.fldCountryName = name}, New valTblCountry With {.fldCountryName = name}})
                db.SubmitChanges()
            End Using

            Using update As New DatabaseUpdate(True, True)
                update.RunCustomQueries("{FixCountries}")
            End Using

            Assert.Equal(1, Utility.DCount("*", "valTblCountries", "fldCountryName = @p0", New SqlParameter("@p0", name)))
            Assert.Equal(1, Utility.DCount("*", "valTblCountries", "fldCountryName = @p0", New SqlParameter("@p0", "United States")))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptSensitiveFieldsMovesAContactWithoutObjectiveOrLicenceDates()
        StandIn.Use()
        Dim disabled As Boolean = Utility.DisableUI
        Try
            Dim name As String = "Sensitive " & StandIn.NewID()
            Utility.RunSQL("INSERT INTO tblContacts (fldCompanyName, fldCurrent, fldContactIncome, fldDriverLicense) VALUES (@p0, 1, 5000, 'D123')", New SqlParameter("@p0", name))
            Dim id As Integer = CInt(Utility.DLookup("fldContactID", "tblContacts", "fldCompanyName = @p0", New SqlParameter("@p0", name)))
            Utility.RunSQL("INSERT INTO ContactInformation (ContactID) VALUES (@p0)", New SqlParameter("@p0", id))
            Utility.DisableUI = True
            Using update As New DatabaseUpdate(True, True)
                update.RunCustomQueries("{EncryptSensitiveFields}")
            End Using
            Dim contact As Contact = New ContactManager(id, ContactManager.ID_Type.ContactID, -1).First
            Assert.Equal(5000.0, contact.ContactIncome)
            Assert.Equal("D123", contact.DriverLicense)
        Finally
            Utility.DisableUI = disabled
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateProjectBudgetsRunTwiceCopiesAStaffBudgetOnce()
        StandIn.Use()
        Try
            Dim projectID As Integer = StandIn.NewID()
            Utility.RunSQL("INSERT INTO tblProjectAssignStaff (fldProjectID, fldEmployeeID, fldStaffBudgetHours) VALUES (@p0, 1, 8)", New SqlParameter("@p0", projectID))

            For run As Integer = 1 To 2
                Using update As New DatabaseUpdate(True, True)
                    update.RunCustomQueries("{UpdateProjectBudgets}")
                End Using
            Next

            Assert.Equal(1, Utility.DCount("*", "ProjectBudget", "ProjectID = @p0", New SqlParameter("@p0", projectID)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
