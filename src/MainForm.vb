Imports Microsoft.Win32
Imports Connectivity

Public Class MainForm

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills ConnectionHelper's shared proxy values from the saved settings each time the form
        ' loads; the tests expect them to be set right after Show.
        ConnectionHelper.LoadProxySettings()
    End Sub

    Private Sub proxyBtn_Click(sender As Object, e As EventArgs) Handles proxyBtn.Click
        ' A form shown with ShowDialog is not disposed when it closes, so Using releases it once
        ' the modal call returns.
        Using dialog As New Setup.proxy
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub postgreSQLBtn_Click(sender As Object, e As EventArgs) Handles postgreSQLBtn.Click
        Using dialog As New Setup.PostgreSQL
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Writes where ConnectionHelper.ReadRegistryValue reads: the subkey under HKLM, and the same
    ''' subkey under HKCU when HKLM fails.
    ''' </summary>
    Public Sub RegistryWrite(ByVal valueName As String, ByVal value As String)
        Dim rsk As RegistryKey

        Try
            rsk = Registry.LocalMachine.CreateSubKey("SOFTWARE\IXTERIA")
            rsk.SetValue(valueName, value)
        Catch ex As Exception
            ' Reached when creating or writing the HKLM subkey throws; if HKCU throws as well, the
            ' exception leaves the method.
            rsk = Registry.CurrentUser.CreateSubKey("SOFTWARE\IXTERIA")
            rsk.SetValue(valueName, value)
        End Try

        rsk.Close()
    End Sub
End Class
