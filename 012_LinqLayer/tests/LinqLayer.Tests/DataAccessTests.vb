Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' The data access the programs share, on the server the program is set to: a value looked up
''' through ScalarConnection, a new row's identity handed back to the manager that saved it,
''' appointments saved together in one transaction, a value cleared on a loaded row written back, an
''' edit of a row deleted meanwhile refused, a table read filtered by a value, and a SQL error handed back
''' as SqlException, also from a manager's save of an existing row.
''' </summary>
Public Class DataAccessTests

    <Fact>
    Public Sub DLookupReadsOneValue()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Looked up"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Assert.Equal("Looked up", ScalarConnection.DLookup("fldCompanyName", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", row.fldContactID)))
            Assert.Null(ScalarConnection.DLookup("fldCompanyName", "tblContacts", "fldContactID = @p0", New SqlParameter("@p0", -row.fldContactID)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ANewContactGetsItsIdentity()
        StandIn.Use()
        Try
            Using contacts As New ContactManager(StandIn.NewID(), ContactManager.ID_Type.ContactID, -1)
                Dim c As Contact = contacts.AddNew()
                c.FullName = "New client"
                contacts.Save(c)

                Assert.True(c.ContactID > 0)
                ' the save bills the contact to itself and gives it its ContactInformation row
                Assert.Equal(c.ContactID, CInt(Utility.DLookup("fldBillingContactID", "tblContacts", "fldContactID = " & c.ContactID)))
                Assert.Equal(1, Utility.DCount("*", "ContactInformation", "ContactID = " & c.ContactID))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AppointmentsSavedTogetherAreRolledBackTogether()
        StandIn.Use()
        Try
            Dim contactID As Integer = StandIn.NewID()
            Using appointments As New ScheduleManager(contactID, False)
                For Each subject In {"Review", New String("x"c, 300)}
                    Dim appointment As Schedule = appointments.AddNew()
                    appointment.ContactID = contactID
                    appointment.BeginTime = Date.Today.AddHours(9)
                    appointment.DisplayAs = subject
                Next
                ' the subject column holds 255 characters: SQL Server refuses the second row
                Assert.Throws(Of SqlException)(Sub() appointments.Save())
            End Using
            Assert.Equal(0, Utility.DCount("*", "tblSchedule", "fldScheduleContactID = " & contactID))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AClearedSyncTokenIsSaved()
        StandIn.Use()
        Try
            Dim row As New tblGoogleSync With {.fldEmployeeID = StandIn.NewID(), .fldContactToken = "token", .fldContactSyncDate = #1/1/2024#,
                .fldTaskSyncDate = #1/1/2024#, .fldCalendarSyncDate = #1/1/2024#, .fldMailSyncDate = #1/1/2024#}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblGoogleSyncs.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Using syncs As New GoogleSyncManager(row.fldEmployeeID)
                Assert.Single(syncs).fldContactToken = ""
                syncs.Save()
            End Using
            Assert.Equal("", CStr(Utility.nz(Utility.DLookup("fldContactToken", "tblGoogleSync", "ID = " & row.ID), "")))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AnEditOfARowDeletedMeanwhileIsNotTakenAsSaved()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Deleted meanwhile"}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.Single(Function(c) c.fldContactID = row.fldContactID).fldCompanyName = "Edited"
                Utility.RunSQL("DELETE FROM tblContacts WHERE fldContactID = " & row.fldContactID)
                Assert.Throws(Of System.Data.Linq.ChangeConflictException)(Sub() Utility.SubmitChanges(db))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ATableReadFilteredByANameFindsItsRow()
        StandIn.Use()
        Try
            Dim row As New tblContact With {.fldCompanyName = "Filtered " & StandIn.NewID()}
            Using db As New PelriNorDataContext(StandIn.ConnectionString)
                db.tblContacts.InsertOnSubmit(row)
                db.SubmitChanges()
            End Using

            Dim rows As New DynamicClassManager("tblContacts", New List(Of String) From {"fldContactID", "fldCompanyName"}, New Dictionary(Of String, String) From {{"fldCompanyName", row.fldCompanyName}})
            Assert.Equal(1, rows.Count)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ARowAddedToATableReadIsInsertedOnce()
        StandIn.Use()
        Try
            Dim name As String = "Added " & StandIn.NewID()
            Dim rows As New DynamicClassManager("tblContacts", New List(Of String) From {"fldContactID", "fldCompanyName"}, New Dictionary(Of String, String) From {{"fldCompanyName", name}})
            Dim row As Object = Activator.CreateInstance(rows.mType)
            row.fldCompanyName = name
            rows.Add(row)
            rows.Save(row)
            ' the first save hands the new identity to the item and to its row, so both later saves update it
            rows.Save()
            rows.Save(row)
            Assert.Equal(1, Utility.DCount("*", "tblContacts", "fldCompanyName = @p0", New SqlParameter("@p0", name)))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub AFailedStatementHandsBackTheSqlError()
        StandIn.Use()
        Try
            Dim sqlError As Exception = Nothing
            ' company 0 is installed with the database
            Assert.False(ScalarConnection.TryRunSql("INSERT INTO tblMyCompanyInfo (fldCompanyID) VALUES (@p0)", sqlError, New SqlParameter("@p0", 0)))
            Assert.Equal(2627, Assert.IsType(Of SqlException)(sqlError).Number)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ARefusedEditOfASavedESignTemplateIsNotTakenAsSaved()
        StandIn.Use()
        Try
            Using templates As New ESignTemplateInfoManager()
                Dim template As ESignTemplateInfo = templates.AddNew()
                template.Name = "Engagement letter"
                templates.Save(template)
                ' the name column holds 128 characters: SQL Server refuses the edit
                template.Name = New String("x"c, 200)
                Assert.Throws(Of SqlException)(Sub() templates.Save(template))
            End Using
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
