''' <summary>
''' Pairs each cell carrier enum value with a readable display name and exposes the value as an
''' integer ID. CellProvider picks its name once, in the constructor, from a fixed Select Case.
''' CellProviderManager is a list that builds one provider for each integer from 0 through 48 when
''' it is created, so a caller gets the whole carrier catalogue from a single New. The manager's
''' dispose support only sets a flag.
''' </summary>
Public Class CellProvider
    ''' <summary>
    ''' Stays empty when the carrier matches no Case below, so such a provider shows a blank name.
    ''' </summary>
    Private _Description As String = "" 'Provider Name
    ''' <summary>
    ''' Kept as the enum and handed out as its underlying integer through ProviderID.
    ''' </summary>
    Private _ProviderID As TextMessage.CellCarrier
    Public Sub New(ByVal Carrier As TextMessage.CellCarrier)
        _ProviderID = Carrier
        ' Several carriers share one brand here and are told apart only by the domain shown in
        ' parentheses.
        Select Case Carrier
            Case TextMessage.CellCarrier.ACSAlaska : _Description = "ACS Alaska"
            Case TextMessage.CellCarrier.Alltel : _Description = "Alllel Wireless"
            Case TextMessage.CellCarrier.ATT : _Description = "AT&T"
            Case TextMessage.CellCarrier.BellMobility : _Description = "Bell Mobility"
            Case TextMessage.CellCarrier.BellSouth : _Description = "Bell South"
            Case TextMessage.CellCarrier.BlueCell : _Description = "Blue Cell"
            Case TextMessage.CellCarrier.Cell1SE : _Description = "Cell 1 SE"
            Case TextMessage.CellCarrier.Cell1USA : _Description = "Cell 1 USA"
            Case TextMessage.CellCarrier.CelloneSF : _Description = "Cell One SF"
            Case TextMessage.CellCarrier.Centurytel : _Description = "Centurytel"
            Case TextMessage.CellCarrier.Clearnet : _Description = "Clearnet"
            Case TextMessage.CellCarrier.CWJamaica : _Description = "CW Jamaica"
            Case TextMessage.CellCarrier.Dobson : _Description = "Dobson"
            Case TextMessage.CellCarrier.EdgeWireless : _Description = "Edge Wireless"
            Case TextMessage.CellCarrier.HickoryTech : _Description = "Hickorytech"
            Case TextMessage.CellCarrier.HoustonCellular : _Description = "Houston Cellular"
            Case TextMessage.CellCarrier.Mactel : _Description = "Mactel"
            Case TextMessage.CellCarrier.MobileMyCingularCom : _Description = "Cingular (mobile.mycingular.com)"
            Case TextMessage.CellCarrier.MobileMyCingularNet : _Description = "Cingular (mobile.mycingular.net)"
            Case TextMessage.CellCarrier.MyCellular : _Description = "My Cellular"
            Case TextMessage.CellCarrier.MyCingularCom : _Description = "Cingular (mycingular.com)"
            Case TextMessage.CellCarrier.MyCingularNet : _Description = "Cingular (mycingular.net)"
            Case TextMessage.CellCarrier.MyCingularTextMessageCom : _Description = "Cingular (mycingular.textmsg.com)"
            Case TextMessage.CellCarrier.MyVZW : _Description = "Verizon Wireless (msg.myvsw.com)"
            Case TextMessage.CellCarrier.ondefor : _Description = "ondefor"
            Case TextMessage.CellCarrier.PioneerenidCellular : _Description = "Pioneerenid Cellular"
            Case TextMessage.CellCarrier.PSCel : _Description = "PCSCel"
            Case TextMessage.CellCarrier.QWest : _Description = "QWest"
            Case TextMessage.CellCarrier.QWestMP : _Description = "QWest MP"
            Case TextMessage.CellCarrier.RogersPCS : _Description = "Rogers PCS"
            Case TextMessage.CellCarrier.SBCEmail : _Description = "SBC"
            Case TextMessage.CellCarrier.SpeedMemo : _Description = "Speed Memo"
            Case TextMessage.CellCarrier.SprintPCS : _Description = "Sprint PCS"
            Case TextMessage.CellCarrier.Suncom1 : _Description = "Suncom1"
            Case TextMessage.CellCarrier.SunGram : _Description = "Sungram"
            Case TextMessage.CellCarrier.SureWest : _Description = "SureWest"
            Case TextMessage.CellCarrier.TelemigCelular : _Description = "iTelemigCelular"
            Case TextMessage.CellCarrier.TeleTexto : _Description = "TeleTexto"
            Case TextMessage.CellCarrier.Telus : _Description = "Telus (msg.telus.com)"
            Case TextMessage.CellCarrier.TextTelus : _Description = "Telus (text.telus.com)"
            Case TextMessage.CellCarrier.Timnet : _Description = "Timnet"
            Case TextMessage.CellCarrier.tmomail : _Description = "T-Mobile"
            Case TextMessage.CellCarrier.tsttMobile : _Description = "TSTTMobile"
            Case TextMessage.CellCarrier.TypeTalkRuralCellular : _Description = "Rural Cellular"
            Case TextMessage.CellCarrier.UnistarUnifon : _Description = "Unistar Unifon"
            Case TextMessage.CellCarrier.USCCTestMsg : _Description = "USCC Text Message"
            Case TextMessage.CellCarrier.VoiceStream : _Description = "VoiceStream"
            Case TextMessage.CellCarrier.Verizon : _Description = "Verizon Wireless (vtext.com)"
            Case TextMessage.CellCarrier.VZPacifica : _Description = "VZ Pacifica"
        End Select
    End Sub
    Public ReadOnly Property Description() As String
        Get
            Return _Description
        End Get
    End Property
    Public ReadOnly Property ProviderID() As Integer
        Get
            ' Implicitly converts the enum to its integer value.
            Return _ProviderID
        End Get
    End Property
End Class

''' <summary>
''' Fills itself with every provider when constructed; IDisposable is implemented so it can sit in a
''' Using block, but disposal releases nothing.
''' </summary>
Public Class CellProviderManager : Inherits Generic.List(Of CellProvider) : Implements IDisposable
    ''' <summary>
    ''' Set by the first Dispose call; later calls just set it again.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Sub New()
        ' Builds 49 providers in ascending order, so a provider's list index equals the integer
        ' that was passed to its constructor.
        For x As Integer = 0 To 48
            ' The Integer is converted to the CellCarrier parameter implicitly, which compiles
            ' only because Option Strict is not on in this file.
            Dim newitem As New CellProvider(x)
            Add(newitem)
        Next
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guarded block is empty, so disposing changes nothing except the flag below.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passes True to mark a call from user code rather than from a finalizer.
        Dispose(True)

        ' Keeps the runtime from finalizing this instance after explicit disposal, as the standard
        ' dispose pattern expects.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
