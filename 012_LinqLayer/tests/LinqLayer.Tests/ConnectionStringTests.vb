Imports System.Data.SqlClient
Imports Xunit

''' <summary>
''' The SQL connection every LinqLayer query opens: built from the company's registry settings,
''' or taken whole from a service that forces its own.
''' </summary>
Public Class ConnectionStringTests

    <Fact>
    Public Sub BuiltFromRegistrySettings()
        RegistrySettings.UseFakeReg = True
        RegistrySettings.SQLServer = "127.0.0.1"
        RegistrySettings.Instance = ""
        RegistrySettings.Database = "dbo"
        RegistrySettings.SQLUser = "otw"
        RegistrySettings.SQLPass = "secret"
        Utility.ForceOverrideSQLConnectionString(Nothing)
        Utility.ResetConnectionString()

        Dim built As New SqlConnectionStringBuilder(Utility.GetSQLConnectionString(45))

        Assert.Equal("127.0.0.1", built.DataSource)
        Assert.Equal("dbo", built.InitialCatalog)
        Assert.Equal("otw", built.UserID)
        Assert.Equal("secret", built.Password)
        Assert.Equal(45, built.ConnectTimeout)
        Assert.Equal(Utility.otAppName, built.ApplicationName)
    End Sub

    <Fact>
    Public Sub ForcedStringWinsAndTakesTheTimeout()
        RegistrySettings.UseFakeReg = True
        Utility.ForceOverrideSQLConnectionString("Data Source=127.0.0.1,1433;Initial Catalog=company7;User ID=sa;Password=x")
        Try
            Dim built As New SqlConnectionStringBuilder(Utility.GetSQLConnectionString(30))
            Assert.Equal("127.0.0.1,1433", built.DataSource)
            Assert.Equal("company7", built.InitialCatalog)
            Assert.Equal(30, built.ConnectTimeout)
            Assert.False(New SqlConnectionStringBuilder(Utility.GetNonMarsSqlConnectionString()).MultipleActiveResultSets)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
