''' <summary>
''' Wraps one extension for settings screens. Extension, display name and permissions are fixed at
''' construction. Each Boolean option reads and writes straight through to RegistrySettings, keyed
''' by the extension string, so nothing is cached here and a change is stored at once. Two instances
''' for the same extension therefore see the same stored options. The always-make-calls option works
''' differently: it is one global value naming a single extension, and an instance reports True only
''' when that value matches its own extension.
''' </summary>
Public Class CrexendoRegistryExtensionSettings

    ''' <summary>
    ''' The key passed to every RegistrySettings accessor below; only the constructor sets it.
    ''' </summary>
    Private _extension As String = String.Empty
    Public ReadOnly Property Extension As String
        Get
            Return _extension
        End Get
    End Property

    Private _displayName As String = String.Empty
    Public ReadOnly Property DisplayName As String
        Get
            Return _displayName
        End Get
    End Property

    Private _extensionDisplay As String = String.Empty
    Public ReadOnly Property ExtensionDisplay As String
        Get
            ' Built on first read and cached afterwards. For example, extension "101" with name
            ' "Front Desk" gives "101 - Front Desk". The " - " separator means the cached text is
            ' never empty, so it is built only once and later name changes would not show.
            If String.IsNullOrEmpty(_extensionDisplay) Then _extensionDisplay = $"{Extension} - {DisplayName}"

            Return _extensionDisplay
        End Get
    End Property


    Private _permissions As New List(Of String)
    ''' <summary>
    ''' The property is read-only, but the list itself is mutable. The constructor copies the
    ''' caller's items into this list, so later changes to the caller's list do not show here.
    ''' </summary>
    Public ReadOnly Property Permissions As List(Of String)
        Get
            Return _permissions
        End Get
    End Property

    ''' <summary>
    ''' This and each option property below forward to the RegistrySettings overload that takes the
    ''' extension, so every get is a fresh read from the store and every set writes immediately.
    ''' </summary>
    Public Property AlertIncomingCall As Boolean
        Get
            Return RegistrySettings.CrexendoAlertIncomingCall(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertIncomingCall(Extension, value)
        End Set
    End Property

    Public Property AlertOutgoingCall As Boolean
        Get
            Return RegistrySettings.CrexendoAlertOutgoingCall(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertOutgoingCall(Extension, value)
        End Set
    End Property

    Public Property AlertCallStarted As Boolean
        Get
            Return RegistrySettings.CrexendoAlertCallStarted(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertCallStarted(Extension, value)
        End Set
    End Property

    Public Property AlertCallEnded As Boolean
        Get
            Return RegistrySettings.CrexendoAlertCallEnded(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertCallEnded(Extension, value)
        End Set
    End Property

    Public Property AlertOnHold As Boolean
        Get
            Return RegistrySettings.CrexendoAlertOnHold(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertOnHold(Extension, value)
        End Set
    End Property

    Public Property AlertOffHold As Boolean
        Get
            Return RegistrySettings.CrexendoAlertOffHold(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertOffHold(Extension, value)
        End Set
    End Property

    Public Property AlertVoicemail As Boolean
        Get
            Return RegistrySettings.CrexendoAlertVoicemail(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertVoicemail(Extension, value)
        End Set
    End Property

    Public Property AlertCallRecording As Boolean
        Get
            Return RegistrySettings.CrexendoAlertCallRecording(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoAlertCallRecording(Extension, value)
        End Set
    End Property

    Public Property DownloadVoicemails As Boolean
        Get
            Return RegistrySettings.CrexendoDownloadVoicemails(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoDownloadVoicemails(Extension, value)
        End Set
    End Property


    Public Property UnknownVoicemailsToUnspecified As Boolean
        Get
            Return RegistrySettings.CrexendoUnknownVoicemailsToUnspecified(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoUnknownVoicemailsToUnspecified(Extension, value)
        End Set
    End Property


    Public Property VoicemailTranscriptionAsNotes As Boolean
        Get
            Return RegistrySettings.CrexendoVoicemailTranscriptionAsNotes(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoVoicemailTranscriptionAsNotes(Extension, value)
        End Set
    End Property

    Public Property DownloadCallRecordings As Boolean
        Get
            Return RegistrySettings.CrexendoDownloadCallRecordings(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoDownloadCallRecordings(Extension, value)
        End Set
    End Property

    Public Property UnknownCallRecordingsToUnspecified As Boolean
        Get
            Return RegistrySettings.CrexendoUnknownCallRecordingsToUnspecified(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoUnknownCallRecordingsToUnspecified(Extension, value)
        End Set
    End Property

    Public Property CallRecordingTranscriptionAsNotes As Boolean
        Get
            Return RegistrySettings.CrexendoCallRecordingTranscriptionAsNotes(Extension)
        End Get
        Set(value As Boolean)
            RegistrySettings.CrexendoCallRecordingTranscriptionAsNotes(Extension, value)
        End Set
    End Property

    Public Property AlwaysMakeCallsOnExtension As Boolean
        Get
            ' Compares trimmed strings, so a stored " 101" still matches extension "101". When the
            ' stored value is empty, only an extension that trims to empty would match.
            Return (Extension.Trim = RegistrySettings.CrexendoAlwaysMakeCallsOnExtension.Trim)
        End Get
        Set(value As Boolean)
            ' Returns early when the state would not change, so the stored global value is not
            ' rewritten needlessly.
            If value = AlwaysMakeCallsOnExtension Then Return


            If value Then
                ' Storing this extension replaces whatever was stored, so at most one extension
                ' holds the option. Turning it on here turns it off for the previous extension.
                RegistrySettings.CrexendoAlwaysMakeCallsOnExtension(Extension)
            Else
                ' Clears the global value only while it still names this extension, so turning the
                ' option off never wipes another extension's choice.
                If RegistrySettings.CrexendoAlwaysMakeCallsOnExtension().Trim = Extension.Trim Then
                    RegistrySettings.CrexendoAlwaysMakeCallsOnExtension("")
                End If
            End If
        End Set
    End Property

    Public Sub New(ByVal extension As String, ByVal displayName As String, ByVal permissions As List(Of String))
        _extension = extension
        _displayName = displayName
        ' The items are copied into the field's own list. AddRange throws ArgumentNullException if
        ' permissions is Nothing.
        _permissions.AddRange(permissions)
    End Sub

End Class
