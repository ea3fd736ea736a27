Imports Xunit

''' <summary>
''' Settings kept in the in-memory store that services and tests use in place of the registry.
''' </summary>
Public Class RegistrySettingsTests

    <Fact>
    Public Sub ABooleanSettingReadsBackAsSaved()
        RegistrySettings.UseFakeReg = True
        RegistrySettings.RefreshActivityListOnTimer = True
        Try
            Assert.True(RegistrySettings.RefreshActivityListOnTimer)
        Finally
            RegistrySettings.RefreshActivityListOnTimer = False
        End Try
    End Sub

End Class
