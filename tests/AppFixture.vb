Imports System.Reflection

' test.runsettings points the registry of the test run at /tmp/ixteria-tests: Mono keeps HKCU
' under $HOME/.mono/registry and HKLM under $MONO_REGISTRY_PATH. The fixture empties it first,
' so that no test reads or leaves values in the machine's registry.
Public Class AppFixture
    Public Const Root As String = "/tmp/ixteria-tests"

    Public Sub New()
        Assert.Equal(Root, Environment.GetEnvironmentVariable("HOME"))
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Directory.CreateDirectory(Root)
    End Sub

    ' The program's subkey under HKCU, where the proxy dialog keeps its values.
    Public Shared Function UserKey() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("SOFTWARE\IXTERIA")
    End Function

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
