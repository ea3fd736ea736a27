' Holds a user's calendar sync settings: an on switch, a folder, a start date and a last-sync
' date, add, update and delete flags, and a sync watermark. The members are plain state with no
' logic, except the watermark, which is kept encrypted in memory and decrypted on read. The
' constructor sets the folder to an empty string and both dates to Utility.NullDate, so a fresh
' instance reads as having no sync dates.
Imports System.Web.UI.WebControls
Imports OTP.PortalServiceModel
Imports OTP.PortalService.ServiceModel

Public Class OMXCalendarSettings
#Region "Calendar Exchange sync helper properties"

    Private _calendarSyncEnabled As Boolean
    Public Property CalendarSyncEnabled() As Boolean
        Get
            Return _calendarSyncEnabled
        End Get
        Set(ByVal value As Boolean)
            _calendarSyncEnabled = value
        End Set
    End Property

    Private _calendarFolder As String

    Public Property CalendarFolder() As String
        Get
            Return _calendarFolder
        End Get
        Set(ByVal value As String)
            _calendarFolder = value
        End Set
    End Property

    Private _syncAppointmentFromDate As Date
    Public Property ExchangeSyncAppointmentsFromDate() As Date
        Get
            Return _syncAppointmentFromDate
        End Get
        Set(ByVal value As Date)
            _syncAppointmentFromDate = value

        End Set
    End Property

    Private _lastSyncDate As Date
    Public Property ExchangeAppointmentLastSyncDate() As Date
        Get
            Return _lastSyncDate
        End Get
        Set(ByVal value As Date)
            _lastSyncDate = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so for each of the three operation flags an unset choice stays distinct from an
    ''' explicit False.
    ''' </summary>
    Private _addAppointments As Boolean?

    Public Property AddAppointments() As Boolean?
        Get
            Return _addAppointments
        End Get
        Set(ByVal value As Boolean?)
            _addAppointments = value
        End Set
    End Property

    Private _updateAppointments As Boolean?
    Public Property UpdateAppointments() As Boolean?
        Get
            Return _updateAppointments
        End Get
        Set(ByVal value As Boolean?)
            _updateAppointments = value
        End Set
    End Property

    Private _deleteAppointments As Boolean?
    Public Property DeleteAppointments() As Boolean?
        Get
            Return _deleteAppointments
        End Get
        Set(ByVal value As Boolean?)
            _deleteAppointments = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field holds only the encrypted form. A null or empty value is stored as Nothing
    ''' instead of being encrypted, and every read passes the field through Decrypt.
    ''' </summary>
    Private _calendarSyncWatermark As String
    Public Property CalendarSyncWatermark() As String
        Get
            Return ExtensionMethods.Decrypt(_calendarSyncWatermark)
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                _calendarSyncWatermark = Nothing
            Else
                _calendarSyncWatermark = ExtensionMethods.Encrypt(value)
            End If

        End Set
    End Property

    ''' <summary>
    ''' The dates start at Utility.NullDate instead of the Date default. The three Boolean? flags
    ''' and the watermark field stay Nothing.
    ''' </summary>
    Public Sub New()
        CalendarFolder = String.Empty
        ExchangeSyncAppointmentsFromDate = Utility.NullDate
        ExchangeAppointmentLastSyncDate = Utility.NullDate
    End Sub

#End Region

End Class
