''' <summary>
''' Brings the company database of the registry's connection (HKCU\Software\Dormetro\SecAttr, see
''' stubs/SqlServer/seed-registry.sh) to the current version as the desktop program does at its start:
''' SilentDatabaseUpdate.DoUpdates, which creates the database when it is new. Prints the version before
''' and after; exits with 1 when the database is still behind the update list (the steps' errors are in
''' the update log and the program's exception log).
''' </summary>
Module Program

    Function Main() As Integer
        Using update As New DatabaseUpdate(True, True)
            Console.WriteLine("database version before: {0}", update.CheckDBVersion())
            SilentDatabaseUpdate.DoUpdates()
            Console.WriteLine("database version after: {0}", update.CheckDBVersion())
            Return If(update.NeedsUpdates, 1, 0)
        End Using
    End Function

End Module
