Imports System.Data.SqlClient
Imports Xunit

' LinqLayer keeps one connection string for the whole process (ForceOverrideSQLConnectionString,
' RegistrySettings): tests that set it must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The database the program installs on a new server: SilentDatabaseUpdate runs DatabaseUpdate, which
''' creates it from the Tables, States and averyLabels scripts, runs the update list (dbVersion) and
''' stamps the version. Needs the SQL Server stand-in (stubs/SqlServer/start.sh) on 127.0.0.1 at
''' STANDIN_PORT (default 14330).
''' </summary>
Public Class DatabaseInstallTests

    <Fact>
    Public Sub NewDatabaseIsInstalledAndStamped()
        StandIn.Use()
        Try
            Using update As New DatabaseUpdate(True, True)
                Dim listed As Double = update.GetUpdateVersion(update.GetTableUpdates())
                Assert.True(listed > 0)
                Assert.Equal(listed, update.CheckDBVersion())
                Assert.False(update.NeedsUpdates)
            End Using
            Assert.Equal(1, CInt(Utility.DLookup("COUNT(*)", "tblMyCompanyInfo2", "fldCompanyID = 0")))
            Assert.Equal("Alabama", Utility.DLookup("StateName", "valTblStates", "[State/Province] = 'AL'"))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub CallerIndexFollowsAContactsNumbers()
        StandIn.Use()
        Try
            Dim name As String = "Caller " & Guid.NewGuid.ToString("N")
            Dim digits As String = (Math.Abs(name.GetHashCode) Mod 9000000 + 1000000).ToString
            Utility.RunSQL("INSERT INTO tblContacts (fldCompanyName, fldMobilePhone) VALUES (@p0, @p1)",
                           New SqlParameter("@p0", name), New SqlParameter("@p1", "(555) " & digits.Insert(3, "-")))
            Dim contactID As Integer = CInt(Utility.DLookup("fldContactID", "tblContacts", "fldCompanyName = @p0", New SqlParameter("@p0", name)))

            Dim found = ContactCallerIndex.Lookup("555" & digits)
            Assert.Single(found)
            Assert.Equal(contactID, found(0).ContactID)
            Assert.Equal(ContactCallerIndex.NumberType.MobilePhone, found(0).PhoneNumberType)

            Utility.RunSQL("UPDATE tblContacts SET fldMobilePhone = NULL WHERE fldContactID = @p0", New SqlParameter("@p0", contactID))
            Assert.Empty(ContactCallerIndex.Lookup("555" & digits))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
