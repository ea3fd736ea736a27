' Declares the delegate signatures that other parts of the partial Invoice class can use to type
' its events.
Imports LinqLayer.InvoiceManager


Partial Public Class Invoice
    Inherits ManagedDTO
    Implements IComparable(Of Invoice), IQbRefItem

#Region "Events"

    Public Delegate Sub ErrorCorrectedEventHandler(message As String)
    ''' <summary>
    ''' ByRef lets a handler replace the Invoice reference the caller passed in.
    ''' </summary>
    Public Delegate Sub SaveRequestedEventHandler(ByRef inv As Invoice)
    Public Delegate Sub UpdateInvoiceToPortal2EventHandler(ByRef invoice As Invoice)
    ''' <summary>
    ''' Passes both the previous and new values so a handler can react to the specific transition.
    ''' </summary>
    Public Delegate Sub InvoiceTypeChangedEventHandler(oldType As InvoiceType, newType As InvoiceType)
    Public Delegate Sub LevelOfDetailChangedEventHandler(oldLevel As InvoiceDetailLevel, newLevel As InvoiceDetailLevel)
    Public Delegate Sub RefreshRequiredEventHandler()

#End Region

End Class
