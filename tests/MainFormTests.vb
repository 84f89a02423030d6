''' <summary>
''' Showing MainForm must load the proxy values saved in HKCU, its two buttons must open the proxy
''' and PostgreSQL dialogs, recognized by their titles, and RegistryWrite must store a value where
''' ReadRegistryValue finds it.
''' </summary>
<Collection("App")>
Public Class MainFormTests

    <Fact>
    Public Sub StartLoadsSavedProxyAndOpensBothDialogs()
        AppFixture.SaveProxy("127.0.0.1", "3128", "user", "secret", "yes")
        ' Off beforehand, so the true asserted below can only come from the load.
        ConnectionHelper.UseProxy = False

        Using main As New MainForm
            main.Show()
            Assert.Equal({"127.0.0.1", "3128", "user", "secret"}, {ConnectionHelper.ProxyServer, CStr(ConnectionHelper.ProxyPort), ConnectionHelper.ProxyUser, ConnectionHelper.ProxyPassword})
            Assert.True(ConnectionHelper.UseProxy)

            Assert.Equal({"Proxy settings"}, AppFixture.Modals(AddressOf main.proxyBtn.PerformClick))
            Assert.Equal({"PostgreSQL Bin-Verzeichnis aktualisieren"}, AppFixture.Modals(AddressOf main.postgreSQLBtn.PerformClick))
        End Using
    End Sub

    <Fact>
    Public Sub RegistryWriteIsWhatReadRegistryValueReads()
        Using main As New MainForm
            main.RegistryWrite("InstallDir", "/opt/ixteria")
        End Using
        Assert.Equal("/opt/ixteria", ConnectionHelper.ReadRegistryValue("InstallDir"))
    End Sub
End Class
