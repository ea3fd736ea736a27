Imports Xunit

''' <summary>
''' The invoice number ranges a company draws its next invoice number from, as the settings screen
''' edits and saves them.
''' </summary>
Public Class InvoiceNumberRangeTests

    <Fact>
    Public Sub ARangeAddedBelowAnOpenRangeEndsWhereThatOneBegins()
        StandIn.Use()
        Try
            Dim ranges As New InvoiceNumberRangeManager(0)
            Dim open As InvoiceNumberRange = ranges.OrderBy(Function(r) r.BeginningNumber).Last
            Dim below As InvoiceNumberRange = ranges.AddNew()
            below.BeginningNumber = open.BeginningNumber - 10
            ranges.Save()

            Assert.Equal(open.BeginningNumber - 1, below.EndingNumber)
            Assert.Contains(open, ranges)
            Assert.Equal(ranges.OrderBy(Function(r) r.BeginningNumber), ranges)
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
