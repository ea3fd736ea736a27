Imports Xunit

''' <summary>
''' The invoice number ranges a company draws its next invoice number from, as the settings screen
''' edits and saves them.
''' </summary>
Public Class InvoiceNumberRangeTests

    <Fact>
    Public Sub TheNextNumberIsFoundAfterTheSelectedRangeIsDeleted()
        StandIn.Use()
        Try
            Dim ranges As New InvoiceNumberRangeManager(0)
            Dim lowest As Integer = ranges.Min(Function(r) r.BeginningNumber)
            Dim added As InvoiceNumberRange = ranges.AddNew()
            added.BeginningNumber = lowest - 1000
            added.SelectedRange = True
            ranges.Delete(added)

            Assert.Equal(ranges(0).NextNumberAvailableInRange, ranges.NextInvoiceNumber)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
