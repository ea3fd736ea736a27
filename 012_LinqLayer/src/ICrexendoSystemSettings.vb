' VOIP settings variant that adds an API key and an observable collection of per-extension
' settings.
Imports System.Collections.ObjectModel

Public Interface ICrexendoSystemSettings
    Inherits IVOIPSystemSettings

    Property ApiKey As String

    ReadOnly Property ExtensionSettings() As ObservableCollection(Of CrexendoExtensionSettings)
End Interface
