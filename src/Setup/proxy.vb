Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Math
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports Connectivity
Namespace Setup
''' <summary>
''' Keeps proxy settings under HKCU\SOFTWARE\IXTERIA and copies them into the shared
''' ConnectionHelper settings. On load it fills the four text boxes from the stored values and
''' copies those values into ConnectionHelper. When the form is shown, it sets the check box from
''' the stored "useproxy" value. Ticking the box turns on proxy use only if all four boxes are
''' filled. Button1 writes the boxes back to the registry and closes the form, while Button3 and
''' Button4 test connectivity, the latter through a proxy built from the stored values.
''' </summary>
Public Class proxy

    ''' <summary>
    ''' Any exception while writing the four values is caught and ignored, and the form closes
    ''' either way.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim key_HKEY_CURRENT_USER_SOFTWARE As Microsoft.Win32.RegistryKey
        ' SOFTWARE is opened writable so CreateSubKey can add IXTERIA when absent; reopening then
        ' gives a writable handle on IXTERIA itself. Every handler below repeats this sequence.
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        key_HKEY_CURRENT_USER_SOFTWARE.CreateSubKey("IXTERIA")
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)
        Try
            key_HKEY_CURRENT_USER_SOFTWARE.SetValue("proxyserver", (tb_proxyserver.Text))
            key_HKEY_CURRENT_USER_SOFTWARE.SetValue("proxyport", (tb_proxyport.Text))
            key_HKEY_CURRENT_USER_SOFTWARE.SetValue("proxyuser", (tb_proxyuser.Text))
            key_HKEY_CURRENT_USER_SOFTWARE.SetValue("proxypwd", (tb_proxypwd.Text))
        Catch ex As Exception

        End Try

        Me.Close()
    End Sub

    Private Sub proxy_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try


            Dim key_HKEY_CURRENT_USER_SOFTWARE As Microsoft.Win32.RegistryKey
            key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            key_HKEY_CURRENT_USER_SOFTWARE.CreateSubKey("IXTERIA")
            key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)
            ' GetValue returns Nothing for a value that was never saved, which leaves the box
            ' empty.
            tb_proxyserver.Text = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyserver")
            ConnectionHelper.ProxyServer = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyserver")
            tb_proxyport.Text = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyport")
            ' TryParse writes 0 when parsing fails, so "8080" gives port 8080, while a missing or
            ' non-numeric value gives 0.
            Int32.TryParse(key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyport"), ConnectionHelper.ProxyPort)
            tb_proxyuser.Text = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyuser")
            ConnectionHelper.ProxyUser = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyuser")
            tb_proxypwd.Text = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxypwd")
            ConnectionHelper.ProxyPassword = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxypwd")

        Catch ex As Exception
            ' Err.Description is filled by VB from the exception just caught.
            MsgBox(Err.Description, vbCritical)
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

    ''' <summary>
    ''' Only a user click raises Click, so the programmatic changes in proxy_Shown and in the Else
    ''' branch below do not rerun this logic; Checked already holds the new state here.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        Dim key_HKEY_CURRENT_USER_SOFTWARE As Microsoft.Win32.RegistryKey
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        key_HKEY_CURRENT_USER_SOFTWARE.CreateSubKey("IXTERIA")
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)
        If CheckBox1.Checked = True Then
            ' VB treats an empty string as equal to Nothing, so an empty box fails this test; And
            ' evaluates all four comparisons.
            If tb_proxyport.Text <> Nothing And tb_proxypwd.Text <> Nothing And tb_proxyserver.Text <> Nothing And tb_proxyuser.Text <> Nothing Then
                'set new proxy value
                key_HKEY_CURRENT_USER_SOFTWARE.SetValue("useproxy", ("yes"))
                ConnectionHelper.UseProxy = True
                Button1.Enabled = True
            Else
                MsgBox("Please, fill in values!")
                ' Unticking the box in code raises no Click, and the stored "useproxy" value is
                ' left as it was.
                CheckBox1.Checked = False
                Button1.Enabled = False
            End If
        Else
            ' Turning the proxy off needs no field check and is saved at once.
            ConnectionHelper.UseProxy = False
            key_HKEY_CURRENT_USER_SOFTWARE.SetValue("useproxy", ("no"))
        End If
    End Sub

    Private Sub proxy_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim key_HKEY_CURRENT_USER_SOFTWARE As Microsoft.Win32.RegistryKey
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        key_HKEY_CURRENT_USER_SOFTWARE.CreateSubKey("IXTERIA")
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)
        Dim regvalue As Object = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("useproxy")
        ' A missing value compares unequal to "yes", so the box starts unticked.
        If regvalue = "yes" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Sets the flag in memory only; nothing is written to the registry.
        ConnectionHelper.UseProxy = True
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Shows whatever CheckOnline returns for the argument True.
        MsgBox(ConnectionHelper.CheckOnline(True))
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim objResponse As HttpWebResponse = Nothing

        Dim pw As NetworkCredential
        Dim objproxy As WebProxy

        Dim req As WebRequest
        Dim strUrl As String
        strUrl = "http://updates.example/reg/checkonline.php"
        ' The second assignment replaces the first, so the request goes to this address.
        strUrl = "http://203.0.113.10/reg/checkonline.php"
        Dim key_HKEY_CURRENT_USER_SOFTWARE As Microsoft.Win32.RegistryKey
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        key_HKEY_CURRENT_USER_SOFTWARE.CreateSubKey("IXTERIA")
        key_HKEY_CURRENT_USER_SOFTWARE = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)

        ' The settings are read again from the registry, not from the text boxes, so unsaved edits
        ' are not used here.
        ConnectionHelper.ProxyServer = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyserver")
        Int32.TryParse(key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyport"), ConnectionHelper.ProxyPort)
        ConnectionHelper.ProxyUser = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxyuser")
        ConnectionHelper.ProxyPassword = key_HKEY_CURRENT_USER_SOFTWARE.GetValue("proxypwd")
        req = WebRequest.Create(strUrl)
        ' The timeout is in milliseconds (500 is half a second); if the request exceeds it,
        ' GetResponse throws, and this handler does not catch it.
        req.Timeout = 500

        'new
        pw = New NetworkCredential(ConnectionHelper.ProxyUser, ConnectionHelper.ProxyPassword)
        objproxy = New WebProxy(ConnectionHelper.ProxyServer, ConnectionHelper.ProxyPort)
        objproxy.Credentials = pw
        req.Proxy = objproxy
        'end new
        objResponse = req.GetResponse

        Dim charset As String = objResponse.CharacterSet
        Dim encoding As Encoding = Encoding.GetEncoding(charset)
        ' The reader decodes the response with the charset the server declared.
        Dim objStreamReader As StreamReader = New StreamReader((objResponse.GetResponseStream), encoding)


    End Sub
End Class
End Namespace
