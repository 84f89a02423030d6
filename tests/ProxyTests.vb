''' <summary>
''' Tests the proxy dialog against HKCU: saved values appear in its fields when it opens, its
''' Button1 writes the four text fields back, and its check box turns the proxy on only when all
''' four fields are filled. ConnectionHelper.UseProxy and the saved useproxy value must stay in step
''' with the check box.
''' </summary>
<Collection("App")>
Public Class ProxyTests

    <Fact>
    Public Sub SavedValuesShowWhenOpened()
        AppFixture.SaveProxy("proxy.local", "8080", "anna", "pw", "yes")

        Using dialog As New Setup.proxy
            dialog.Show()
            ' Lets queued window messages run before the fields are read.
            Application.DoEvents()
            Assert.Equal({"proxy.local", "8080", "anna", "pw"}, {dialog.tb_proxyserver.Text, dialog.tb_proxyport.Text, dialog.tb_proxyuser.Text, dialog.tb_proxypwd.Text})
            Assert.True(dialog.CheckBox1.Checked)
        End Using

        ' A port saved empty is no error, and the other values still load.
        AppFixture.SaveProxy("proxy.local", "", "anna", "pw")
        Try
            Using dialog As New Setup.proxy
                ' Opening the dialog inside Modals catches any message box; an empty list means
                ' none was shown.
                Assert.Empty(AppFixture.Modals(AddressOf dialog.Show))
                Assert.Equal({"anna", "pw"}, {dialog.tb_proxyuser.Text, dialog.tb_proxypwd.Text})
            End Using
        Finally
            ' Removed so that no empty port reaches later tests that share this registry.
            AppFixture.UserKey().DeleteValue("proxyport")
        End Try
    End Sub

    <Fact>
    Public Sub TakeOverStoresTheFourFields()
        Using dialog As New Setup.proxy
            dialog.Show()
            dialog.tb_proxyserver.Text = "10.0.0.1"
            dialog.tb_proxyport.Text = "81"
            dialog.tb_proxyuser.Text = "bert"
            dialog.tb_proxypwd.Text = "geheim"
            dialog.Button1.PerformClick()
        End Using

        Dim saved = AppFixture.UserKey()
        Assert.Equal({"10.0.0.1", "81", "bert", "geheim"}, {saved.GetValue("proxyserver"), saved.GetValue("proxyport"), saved.GetValue("proxyuser"), saved.GetValue("proxypwd")})
    End Sub

    <Fact>
    Public Sub UseProxyNeedsAllFourFields()
        ' Starts from "no", so each later value of useproxy must come from the clicks.
        AppFixture.UserKey().SetValue("useproxy", "no")
        ConnectionHelper.UseProxy = False

        Using dialog As New Setup.proxy
            dialog.Show()
            Application.DoEvents()
            dialog.tb_proxyserver.Text = "proxy.local"
            dialog.tb_proxyport.Text = "8080"
            dialog.tb_proxyuser.Text = "anna"
            dialog.tb_proxypwd.Text = ""

            ' Click turns the box on first, so the assert that it is off again shows that the
            ' handler undid the toggle after the message.
            Assert.Equal({"Please, fill in values!"}, AppFixture.Modals(Sub() AppFixture.Click(dialog.CheckBox1)))
            Assert.False(dialog.CheckBox1.Checked)
            Assert.False(ConnectionHelper.UseProxy)
            Assert.Equal("no", AppFixture.UserKey().GetValue("useproxy"))

            dialog.tb_proxypwd.Text = "pw"
            AppFixture.Click(dialog.CheckBox1)
            Assert.True(ConnectionHelper.UseProxy)
            Assert.True(dialog.Button1.Enabled)
            Assert.Equal("yes", AppFixture.UserKey().GetValue("useproxy"))

            AppFixture.Click(dialog.CheckBox1)
            Assert.False(ConnectionHelper.UseProxy)
            Assert.Equal("no", AppFixture.UserKey().GetValue("useproxy"))
        End Using
    End Sub
End Class
