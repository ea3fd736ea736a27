Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The data context's own connection string (PelriNorProConnectionString1, which the parameterless
        ''' PelriNorDataContext reads) is the one Utility builds from the registry settings, or the one a
        ''' service forced, so every context reaches the same server.
        ''' </summary>
        Default Public Overrides Property Item(propertyName As String) As Object
            Get
                If propertyName = "PelriNorProConnectionString1" Then Return Utility.GetSQLConnectionString()
                Return MyBase.Item(propertyName)
            End Get
            Set(value As Object)
                MyBase.Item(propertyName) = value
            End Set
        End Property

    End Class

End Namespace
