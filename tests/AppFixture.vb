Imports System.Reflection

' test.runsettings points the registry of the test run at /tmp/ixteria-tests: Mono keeps HKCU
' under $HOME/.mono/registry and HKLM under $MONO_REGISTRY_PATH. The fixture empties it first,
' so that no test reads or leaves values in the machine's registry. Then it starts the web
' stand-in, serving the folder Web, on the port of $http_proxy, Mono's default proxy.
Public Class AppFixture
    Public Const Root As String = "/tmp/ixteria-tests"
    Public Const Web As String = Root & "/www"
    Public Shared ReadOnly Port As Integer = New Uri(Environment.GetEnvironmentVariable("http_proxy")).Port

    Public Sub New()
        Assert.Equal(Root, Environment.GetEnvironmentVariable("HOME"))
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Directory.CreateDirectory(Web)

        Call New Threading.Thread(Sub() WebStub.Main({Web, Port.ToString()})) With {.IsBackground = True}.Start()
        For attempt As Integer = 1 To 100
            Try
                Using New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ' The program's subkey under HKCU, where the proxy dialog keeps its values.
    Public Shared Function UserKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("SOFTWARE\IXTERIA")
    End Function

    ' Saves values as the proxy dialog does: proxyserver, proxyport, proxyuser, proxypwd, useproxy.
    Public Shared Sub SaveProxy(ParamArray values() As String)
        Dim names() As String = {"proxyserver", "proxyport", "proxyuser", "proxypwd", "useproxy"}
        For i As Integer = 0 To values.Length - 1
            UserKey().SetValue(names(i), values(i))
        Next
    End Sub

    ' Clicks a control as the user does (a check box toggles, then raises Click).
    Public Shared Sub Click(control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ' Runs action and closes each modal window (dialog or message box) that it opens on this
    ' thread's message loop. Returns their texts: a message box's message, else the title.
    Public Shared Function Modals(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    For Each window In Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToList()
                        Dim message = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        texts.Add(If(message Is Nothing, window.Text, message.GetValue(window)))
                        window.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function
End Class

<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class
