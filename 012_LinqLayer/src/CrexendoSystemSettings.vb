' Holds system-wide settings plus the per-extension settings, and converts the whole object to and
' from XML. One dirty flag combines this object's own edits with its extensions' edits. The getter
' reports either, and clearing the flag cascades the reset to every extension. Scalar setters
' ignore assignments that would not change the value. The constructor hooks the collection, so
' adding or removing an extension also marks the object dirty.
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Public Class CrexendoSystemSettings
    Implements ICrexendoSystemSettings


    Sub New()
        ' A single subscription covers the object's lifetime because the collection is created
        ' with the field and never replaced. XmlSerializer fills this collection by adding items,
        ' so FromXML with any extensions leaves HasChanged True.
        AddHandler ExtensionSettings.CollectionChanged, Sub() HasChanged = True
    End Sub

    Private _hasChanged As Boolean = False
    <XmlIgnore>
    Public Property HasChanged() As Boolean Implements IVOIPSystemSettings.HasChanged
        Get
            If Not _hasChanged Then
                ' When the own flag is False, the result is True if any extension is dirty. For
                ' example, one edited extension makes the whole object dirty even though no
                ' property here changed.
                Return _extensionSettings.Any(Function(x) x.HasChanged)
            End If

            Return _hasChanged
        End Get
        Set(ByVal value As Boolean)
            _hasChanged = value
            ' Only a reset cascades: setting False clears every extension, while setting True
            ' leaves them alone. ToList takes a snapshot of the collection before iterating.
            If Not (_hasChanged) Then _extensionSettings.ToList.ForEach(Sub(x) x.HasChanged = _hasChanged)
        End Set
    End Property

    <XmlIgnore()>
    Public Property DataSource() As VOIPSettings
        Get
            Return _dataSource
        End Get
        Set(ByVal value As VOIPSettings)
            _dataSource = value
        End Set
    End Property
    Private _dataSource As New VOIPSettings

    Private _apiKey As String
    Public Property ApiKey() As String Implements ICrexendoSystemSettings.ApiKey
        Get
            Return _apiKey
        End Get
        Set(ByVal value As String)
            If _apiKey = value Then Return
            _apiKey = value
            HasChanged = True
        End Set
    End Property

    Public Property EmployeeID() As Integer Implements IVOIPSystemSettings.EmployeeID
        Get
            ' EmployeeID is stored on the DataSource object rather than in a field, so replacing
            ' DataSource changes it without setting HasChanged.
            Return nz(_dataSource.EmployeeID, 0)
        End Get
        Set(ByVal value As Integer)
            If EmployeeID = value Then Return
            _dataSource.EmployeeID = value
            HasChanged = True
        End Set
    End Property

    Private _enabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            If _enabled = value Then Return
            _enabled = value
            HasChanged = True
        End Set
    End Property

    Public ReadOnly Property EmployeeName() As String
        Get
            ' Looked up on every read through GetStaffFullName. The name is never stored, so it
            ' plays no part in HasChanged.
            Return GetStaffFullName(EmployeeID)
        End Get
    End Property

    Private _extensionSettings As New ObservableCollection(Of CrexendoExtensionSettings)
    Public ReadOnly Property ExtensionSettings() As ObservableCollection(Of CrexendoExtensionSettings) Implements ICrexendoSystemSettings.ExtensionSettings
        Get
            Return _extensionSettings
        End Get
    End Property

    Private _notificationTimeout As Integer
    Public Property NotificationTimeout() As Integer
        Get
            Return _notificationTimeout
        End Get
        Set(value As Integer)
            If _notificationTimeout = value Then Return
            _notificationTimeout = value
            HasChanged = True
        End Set
    End Property

    Public Function ToXML() As String Implements IVOIPSystemSettings.ToXML
        Return OtpXMLSerializer.ToXMLString(Me)
    End Function

    Public Shared Function FromXML(ByVal xml As String) As CrexendoSystemSettings
        Return OtpXMLSerializer.FromXMLString(Of CrexendoSystemSettings)(xml)
    End Function

End Class
