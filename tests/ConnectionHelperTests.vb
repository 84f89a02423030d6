<Collection("App")>
Public Class ConnectionHelperTests

    <Fact>
    Public Sub LoadProxySettingsRules()
        Dim saved = AppFixture.UserKey()
        saved.SetValue("proxyport", "acht")
        saved.SetValue("useproxy", "ja")
        ConnectionHelper.UseProxy = True

        ConnectionHelper.LoadProxySettings()

        Assert.Equal(0, ConnectionHelper.ProxyPort)
        Assert.False(ConnectionHelper.UseProxy)
    End Sub

    <Fact>
    Public Sub DriveSerialKeyIsSeedMachineAndStartupDriveSerial()
        ConnectionHelper.LicenseSeed = 0
        Assert.Null(ConnectionHelper.GetDriveSerialKey())

        Dim stat = Process.Start(New ProcessStartInfo("stat", "-c %d """ & Application.StartupPath & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim serial As String = stat.StandardOutput.ReadToEnd().Trim()
        ConnectionHelper.LicenseSeed = 42
        Try
            Assert.Equal("42" & Environment.MachineName.ToUpper() & serial, ConnectionHelper.GetDriveSerialKey())
        Finally
            ConnectionHelper.LicenseSeed = 0
        End Try
    End Sub
End Class
