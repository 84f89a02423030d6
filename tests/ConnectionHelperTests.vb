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
End Class
