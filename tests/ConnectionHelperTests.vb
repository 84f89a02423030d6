''' <summary>
''' Tests ConnectionHelper against the fixture's registry and local web server: proxy values loaded
''' from HKCU, the licence key built from seed, machine name and drive, line downloads, and the
''' online check with and without a proxy. The tests set ConnectionHelper's shared fields directly,
''' and some reset them afterwards, since every class in the App collection shares one fixture and
''' the same static values.
''' </summary>
<Collection("App")>
Public Class ConnectionHelperTests

    <Fact>
    Public Sub LoadProxySettingsRules()
        ' The port "acht" is not a number and "ja" is not the "yes" that turns the proxy on, so
        ' the test expects port 0 and the proxy off, though it was on before.
        AppFixture.SaveProxy("proxy.local", "acht", "anna", "pw", "ja")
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
            ' Seed 42 on a machine named box whose device number is 2049 must give "42BOX2049";
            ' the number is stat's %d, the st_dev that FileSystemObject computes from mountinfo.
            Assert.Equal("42" & Environment.MachineName.ToUpper() & serial, ConnectionHelper.GetDriveSerialKey())
        Finally
            ConnectionHelper.LicenseSeed = 0
        End Try
    End Sub

    <Fact>
    Public Sub DownloadLinesSplitsOnBrAndKeepsEmptyParts()
        File.WriteAllText(Path.Combine(AppFixture.Web, "lines.txt"), "a<br><br>b" & vbLf & "c")
        ' With UseProxy off, the request goes through Mono's default proxy from $http_proxy, which
        ' is the fixture's web server.
        ConnectionHelper.UseProxy = False

        ' Two <br> in a row leave an empty part, and the newline splits too.
        Assert.Equal({"a", "", "b", "c"}, ConnectionHelper.DownloadLines("https://updates.example/lines.txt"))
    End Sub

    <Fact>
    Public Sub CheckOnlineFindsTheMarkerWithAndWithoutProxy()
        Directory.CreateDirectory(Path.Combine(AppFixture.Web, "reg"))
        File.WriteAllText(Path.Combine(AppFixture.Web, "reg", "checkonline.php"), "online<br>26aF")
        Dim online As Boolean
        ConnectionHelper.UseProxy = False
        ConnectionHelper.OnlineChecked = False
        AppFixture.Modals(Sub() online = ConnectionHelper.CheckOnline())
        Assert.True(online)

        ' With the proxy on, only the proxy of the settings leads to the stand-in.
        Dim defaultProxy = Net.WebRequest.DefaultWebProxy
        ' Nothing is expected to answer on port 9, so a request that took the default proxy would
        ' fail.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", 9)
        ConnectionHelper.UseProxy = True
        ConnectionHelper.ProxyServer = "127.0.0.1"
        ConnectionHelper.ProxyPort = AppFixture.Port
        ConnectionHelper.OnlineChecked = False
        ' IsOnline is cleared so that a true result can only come from this check.
        ConnectionHelper.IsOnline = False
        Try
            AppFixture.Modals(Sub() online = ConnectionHelper.CheckOnline())
            Assert.True(online)

            ' An unreachable proxy ends the check offline after the attempts of one download.
            ConnectionHelper.ProxyPort = 9
            ConnectionHelper.OnlineChecked = False
            ' Each closed modal window is counted, so the 12 pins how many messages one failed
            ' download shows.
            Assert.Equal(12, AppFixture.Modals(Sub() online = ConnectionHelper.CheckOnline()).Count)
            Assert.False(online)
        Finally
            ' Restored so that later tests in the collection reach the web server through
            ' $http_proxy again.
            Net.WebRequest.DefaultWebProxy = defaultProxy
            ConnectionHelper.UseProxy = False
        End Try
    End Sub
End Class
