Imports Xunit

''' <summary>
''' The tax regions kept through TaxRegionManager.
''' </summary>
Public Class TaxRegionTests

    <Fact>
    Public Sub ARegionDeletedBeforeItsFirstSaveIsNeverStored()
        StandIn.Use()
        Try
            Dim name As String = "Region " & StandIn.NewID()
            Using regions As New TaxRegionManager
                Dim region As TaxRegion = regions.AddNew()
                region.RegionDescription = name
                regions.Delete(region)
                regions.Save()
            End Using
            Assert.Equal(0, Utility.DCount("*", "valtblTaxRegions", "fldRegionDesc = '" & name & "'"))
        Finally
            Utility.ForceOverrideSQLConnectionString(Nothing)
        End Try
    End Sub

End Class
