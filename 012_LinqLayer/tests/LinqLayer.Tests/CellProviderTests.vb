Imports Xunit

''' <summary>
''' The carrier pick list for text-message reminders: each entry's index is the carrier value
''' stored for the employee, and every carrier has a name.
''' </summary>
Public Class CellProviderTests

    <Fact>
    Public Sub EveryCarrierIsListedAtItsOwnValueWithAName()
        Using providers As New CellProviderManager
            Assert.Equal([Enum].GetValues(GetType(TextMessage.CellCarrier)).Length, providers.Count)
            For i As Integer = 0 To providers.Count - 1
                Assert.Equal(i, providers(i).ProviderID)
                Assert.NotEqual("", providers(i).Description)
            Next
            Assert.Equal("Verizon Wireless (vtext.com)", providers(TextMessage.CellCarrier.Verizon).Description)
        End Using
    End Sub

End Class
