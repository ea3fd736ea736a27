''' <summary>
''' Portal lookups: an invoice is found by the id the portal gave it.
''' </summary>
Public Class Portal2Home
    ''' <summary>
    ''' An invoice's portal id, and whether it is a Portal2 id or an id of the older portal.
    ''' </summary>
    Public Class PortalID2
        Public ReadOnly Property IsPortal2ID As Boolean
        Public ReadOnly Property PortalID As Integer

        Public Sub New(ByVal isPortal2ID As Boolean, ByVal portalID As Integer)
            Me.IsPortal2ID = isPortal2ID
            Me.PortalID = portalID
        End Sub
    End Class
End Class
