''' <summary>
''' Exposes the global token and the on/off switch as instance properties that read and write
''' RegistrySettings directly, so each access goes to the store.
''' </summary>
Public Class CrexendoSettings
    Public Property CrexendoToken As String
        Get
            Return RegistrySettings.CrexendoToken
        End Get
        Set(value As String)
            RegistrySettings.CrexendoToken = value
        End Set
    End Property


    Public Property Enabled As Boolean
        Get
            Return RegistrySettings.CrexendoEnabled
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoEnabled = value
        End Set
    End Property
End Class
