''' <summary>
''' The SQL Server stand-in the database tests use: 127.0.0.1 at STANDIN_PORT (default 14330), with the
''' program's own database installed on it by SilentDatabaseUpdate.
''' </summary>
Friend Module StandIn

    Friend ReadOnly Property ConnectionString As String
        Get
            Return "Data Source=127.0.0.1," & If(Environment.GetEnvironmentVariable("STANDIN_PORT"), "14330") & ";Initial Catalog=PelriNorPro;User ID=sa;Password=stand-in"
        End Get
    End Property

    ''' <summary>
    ''' Points LinqLayer at the stand-in and installs the database when it is new.
    ''' </summary>
    Friend Sub Use()
        Utility.ForceOverrideSQLConnectionString(ConnectionString)
        SilentDatabaseUpdate.DoUpdates()
    End Sub

    ''' <summary>
    ''' An id no other test's rows use (the tests share one database).
    ''' </summary>
    Friend Function NewID() As Integer
        Return Math.Abs(Guid.NewGuid.GetHashCode Mod 1000000000) + 1000
    End Function

End Module
