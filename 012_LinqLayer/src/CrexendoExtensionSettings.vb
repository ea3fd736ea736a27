' Holds one extension's settings as a serializable set of properties. Every setter stores the
' value, sets HasChanged and raises PropertyChanged with the property's name, so bound views
' refresh and an owner can tell the object was edited. Setters do not compare old and new values,
' so assigning the same value still counts as a change. Deserialization assigns through these
' setters, so a freshly loaded instance reports HasChanged True until an owner clears it, as the
' system settings class does through its own HasChanged setter.
Imports System.Xml.Serialization
Imports System.ComponentModel

Public Class CrexendoExtensionSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor so it can create instances before filling
    ''' their properties.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "INotifyPropertyChanged Members"
    ''' <summary>
    ''' The dirty flag. Its setter neither compares values nor raises PropertyChanged, so clearing
    ''' the flag is silent to bound views.
    ''' </summary>
    Private _hasChanged As Boolean = False
    ''' <summary>
    ''' Kept out of XML, so a saved file never carries a dirty state.
    ''' </summary>
    <XmlIgnore>
    Public Property HasChanged() As Boolean
        Get
            Return _hasChanged
        End Get
        Set(ByVal value As Boolean)
            _hasChanged = value
        End Set
    End Property

    ' Declare the event
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region


    Private _extension As String
    Public Property Extension() As String
        Get
            Return _extension
        End Get
        Set(value As String)
            _extension = value
            ' The flag is set before the event is raised, so handlers that read HasChanged during
            ' PropertyChanged already see True.
            HasChanged = True
            ' Data binding matches on this literal, so it must equal the property name exactly.
            ' Renaming the property means updating the string too; the same holds for every setter
            ' below.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Extension"))
        End Set
    End Property

    Private _extensionDisplay As String
    Public Property ExtensionDisplay() As String
        Get
            Return _extensionDisplay
        End Get
        Set(value As String)
            _extensionDisplay = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ExtensionDisplay"))
        End Set
    End Property

    Private _enabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Enabled"))
        End Set
    End Property

    Private _incomingCalls As Boolean
    Public Property IncomingCalls() As Boolean
        Get
            Return _incomingCalls
        End Get
        Set(value As Boolean)
            _incomingCalls = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IncomingCalls"))
        End Set
    End Property

    Private _outgoingCalls As Boolean
    Public Property OutgoingCalls() As Boolean
        Get
            Return _outgoingCalls
        End Get
        Set(value As Boolean)
            _outgoingCalls = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("OutgoingCalls"))
        End Set
    End Property

    Private _missedCalls As Boolean
    Public Property MissedCalls() As Boolean
        Get
            Return _missedCalls
        End Get
        Set(value As Boolean)
            _missedCalls = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("MissedCalls"))
        End Set
    End Property

    Private _voiceMails As Boolean
    Public Property VoiceMails() As Boolean
        Get
            Return _voiceMails
        End Get
        Set(value As Boolean)
            _voiceMails = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("VoiceMails"))
        End Set
    End Property

    Private _callRecordings As Boolean
    Public Property CallRecordings() As Boolean
        Get
            Return _callRecordings
        End Get
        Set(value As Boolean)
            _callRecordings = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CallRecordings"))
        End Set
    End Property

    Private _downloadVMToDM As Boolean
    Public Property DownloadVMToDM() As Boolean
        Get
            Return _downloadVMToDM
        End Get
        Set(value As Boolean)
            _downloadVMToDM = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DownloadVMToDM"))
        End Set
    End Property

    Private _unknownVMToUnspecified As Boolean
    Public Property UnknownVMToUnspecified() As Boolean
        Get
            Return _unknownVMToUnspecified
        End Get
        Set(value As Boolean)
            _unknownVMToUnspecified = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UnknownVMToUnspecified"))
        End Set
    End Property

    Private _downloadCRToDM As Boolean
    Public Property DownloadCRToDM() As Boolean
        Get
            Return _downloadCRToDM
        End Get
        Set(value As Boolean)
            _downloadCRToDM = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DownloadCRToDM"))
        End Set
    End Property

    Private _unknownCRToUnspecified As Boolean
    Public Property UnknownCRToUnspecified() As Boolean
        Get
            Return _unknownCRToUnspecified
        End Get
        Set(value As Boolean)
            _unknownCRToUnspecified = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UnknownCRToUnspecified"))
        End Set
    End Property

    Private _useForCalls As Boolean
    Public Property UseForCalls() As Boolean
        Get
            Return _useForCalls
        End Get
        Set(value As Boolean)
            _useForCalls = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UseForCalls"))
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list rather than Nothing. Adding or removing items on the returned list
    ''' changes it in place without setting HasChanged or raising PropertyChanged. Only replacing
    ''' the whole list through the setter does either.
    ''' </summary>
    Private _permissions As New List(Of String)
    Public Property Permissions() As List(Of String)
        Get
            Return _permissions
        End Get
        Set(value As List(Of String))
            _permissions = value
            HasChanged = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Permissions"))
        End Set
    End Property

End Class
