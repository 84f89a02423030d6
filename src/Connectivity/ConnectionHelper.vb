' Keeps shared connection state and licensing helpers for the application. LoadProxySettings
' copies proxy settings from the current user's registry into module fields, and DownloadLines
' reads those fields each time it builds a request, so the settings must be loaded before
' downloading if a proxy is needed. CheckOnline calls DownloadLines against a fixed endpoint and
' caches the answer in OnlineChecked and IsOnline. GetDriveSerialKey builds a key string from
' LicenseSeed, the machine name and a drive serial. ReadRegistryValue reads named values from a
' vendor subkey under the machine or user hive.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net
Imports System.IO.Compression
Imports System.Threading
Imports Microsoft.Win32
Imports System.Management

Namespace Connectivity
Module ConnectionHelper


    ''' <summary>
    ''' OnlineChecked is set as soon as a download returns a list, and from then on CheckOnline
    ''' skips the network and returns the cached IsOnline.
    ''' </summary>
    Public OnlineChecked As Boolean = False
    Public IsOnline As Boolean = False
    ''' <summary>
    ''' These proxy fields are filled by LoadProxySettings and used by DownloadLines only while
    ''' UseProxy is True.
    ''' </summary>
    Public UseProxy As Boolean = False
    Public ProxyServer As String
    Public ProxyPort As Integer
    Public ProxyUser As String
    Public ProxyPassword As String
    ''' <summary>
    ''' A LicenseSeed of zero makes GetDriveSerialKey return Nothing without touching the drive.
    ''' </summary>
    Public LicenseSeed As Integer = 0

    ''' <summary>
    ''' Joins the seed, the upper-cased machine name and the drive serial with no separators. For
    ''' example, seed 7, machine "pc1" and serial 12345 give "7PC112345". Returns Nothing if the
    ''' drive is not ready or if any call throws.
    ''' </summary>
    Public Function GetDriveSerialKey()
        If LicenseSeed = 0 Then
            Return Nothing
        Else

            Dim diskQuery As New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
            Dim serial As String = Nothing
            Try
                If IsNothing(serial) = True Then
                    Dim diskDrive As Object = CreateObject("Scripting.FileSystemObject")

                    ' Uses late-bound COM calls to find the drive that holds the application's
                    ' startup folder, so the key follows the drive the program runs from.
                    Dim someDrv As Object = diskDrive.GetDrive(diskDrive.GetDriveName(Application.StartupPath))

                    If someDrv.IsReady = True Then
                        Dim serialNumber As Integer = someDrv.SerialNumber
                        serial = someDrv.serialnumber

                        Dim key As String = CStr(LicenseSeed) & Environment.MachineName.ToUpper & serial.ToString
                        Return key
                    Else
                        Dim serialNumber As Integer = -1
                    End If
                    someDrv = Nothing
                End If

            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Opening the machine hive for writing usually needs elevated rights, and when that throws the
    ''' Catch repeats the same steps on the current-user hive. The subkey is created if it is
    ''' missing, so Nothing means the value is absent. An error inside the fallback reaches the
    ''' caller.
    ''' </summary>
    Public Function ReadRegistryValue(ByVal valueName As String) As String
        Dim rsk As RegistryKey
        Dim rVal As String = Nothing

        Try
            rsk = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
            rsk.CreateSubKey("IXTERIA")
            rsk = Registry.LocalMachine.OpenSubKey("SOFTWARE\IXTERIA", True)

            rVal = rsk.GetValue(valueName)
        Catch ex As Exception
            rsk = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            rsk.CreateSubKey("IXTERIA")
            rsk = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)

            rVal = rsk.GetValue(valueName)
        End Try


        rsk.Close()

        Return rVal


    End Function

    ''' <summary>
    ''' ProxyPort is reset to 0 and stays 0 if the stored text is not an integer. The user, password
    ''' and proxy flag are read only when a proxyport value exists, and otherwise UseProxy keeps its
    ''' previous value.
    ''' </summary>
    Public Sub LoadProxySettings()
        Dim rsk As RegistryKey

        Try
            rsk = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
            rsk.CreateSubKey("IXTERIA")
            rsk = Registry.CurrentUser.OpenSubKey("SOFTWARE\IXTERIA", True)

            ProxyServer = rsk.GetValue("proxyserver")
            ProxyPort = 0

            If IsNothing(rsk.GetValue("proxyport")) = False Then
                Int32.TryParse(rsk.GetValue("proxyport").ToString, ProxyPort)

                ProxyUser = rsk.GetValue("proxyuser")
                ProxyPassword = rsk.GetValue("proxypwd")

                ' Only the exact text "yes" turns the proxy on.
                If rsk.GetValue("useproxy") = "yes" Then
                    UseProxy = True
                Else
                    UseProxy = False
                End If
            End If
            rsk.Close()

        Catch ex As Exception
            ' Any registry error turns the proxy off.
            UseProxy = False
        End Try


    End Sub
    ''' <summary>
    ''' Retries until a response arrives and returns Nothing once retries run out. An error while
    ''' reading the body returns the lines collected so far. Each line is split on "&lt;br&gt;" and
    ''' empty parts are kept, so "a&lt;br&gt;b" adds "a" and "b", while "a&lt;br&gt;" adds "a" and
    ''' "".
    ''' </summary>
    Public Function DownloadLines(ByVal url As String, Optional ByVal showMessages As Boolean = True) As List(Of String)
        Dim lines As New List(Of String)
        Dim timeout As Integer = 4000
        Dim response As HttpWebResponse = Nothing
        Dim line As String = Nothing
        Try

            Dim attempts As Integer = 0
            Do While IsNothing(response)
                Try
                    Dim request As WebRequest

                    ServicePointManager.Expect100Continue = True
                    ServicePointManager.CheckCertificateRevocationList = False
                    request = WebRequest.Create(url)
                    request.Timeout = timeout
                    request.UseDefaultCredentials = True
                    If UseProxy = True Then
                        Dim myCreds As New NetworkCredential(ProxyUser, ProxyPassword)
                        Dim myProxy As New WebProxy(ProxyServer, ProxyPort)
                        myProxy.Credentials = myCreds
                        request.Proxy = myProxy
                    End If
                    ' The pause runs before every attempt, the first one included, so with the
                    ' 4000 ms timeout one attempt can take about 5.5 seconds.
                    Thread.Sleep(1500)
                    response = request.GetResponse()
                Catch ex As Exception
                    Debug.Print(Err().Description)
                    ' Unless showMessages is False, every failed attempt shows a message box, so
                    ' the user may see up to 11 prompts.
                    If showMessages Then MsgBox(Err().Description)
                    Beep()
                End Try
                attempts = attempts + 1
                ' The count rises after each try, so the loop gives up on the eleventh failure.
                If attempts > 10 Then
                    If showMessages Then MsgBox("Webserver IXTERIA Mobileservices aus nicht erreichbar: " & Mid(url, 1, 20))
                    Return Nothing
                End If
            Loop

            Debug.Print("Nach While")

            Dim charSet As String = response.CharacterSet
            ' GetEncoding throws for a charset name it does not recognise, and the outer Catch
            ' then returns an empty list.
            Dim textEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(charSet)
            Dim reader As StreamReader = New StreamReader(response.GetResponseStream(), textEncoding)
            line = ""
            Dim parts() As String = Nothing
            Do While Not line Is Nothing
                line = reader.ReadLine()
                If Not line Is Nothing Then
                    parts = line.Split(New String() {"<br>"}, StringSplitOptions.None)
                    For Each part In parts
                        If Not IsNothing(part) Then lines.Add(part)
                    Next
                End If
            Loop

            reader.Close()
            response.Close()
            Debug.Print("erfolg")
        Catch ex As Exception
            If showMessages Then MsgBox(Err().Description, , "Funktion GetPHP meldet:")
        End Try
        Return lines
    End Function

    ''' <summary>
    ''' An empty list returns the current IsOnline at once. A non-empty list without the expected
    ''' token is fetched again, up to 20 times, with 500 ms between tries.
    ''' </summary>
    Public Function CheckOnline(Optional ByVal showMessages As Boolean = True) As Boolean
        If OnlineChecked = False Then
            Dim url As String = "https://mobileservices.ixteria.at/reg/checkonline.php"
            Dim attempts As Integer = 0
            Do While attempts < 20
                Try
                    ' If DownloadLines returns Nothing, reading Count throws. DownloadLines has
                    ' already made its attempts, so the Catch then ends the check offline.
                    Dim result As List(Of String) = DownloadLines(url, showMessages)
                    OnlineChecked = True
                    If result.Count > 0 Then
                        For Each entry In result
                            If entry = "26aF" Then
                                IsOnline = True
                                Return IsOnline
                            End If
                        Next
                        attempts = attempts + 1
                    Else
                        Return IsOnline
                    End If

                Catch ex As Exception
                    Beep()
                    IsOnline = False
                    Debug.Print(Err().Description)

                    Exit Do

                End Try
                Thread.Sleep(500)
            Loop

        End If

        ' Reached after 20 lists without the token, after a failed download, or when a cached
        ' result exists.
        Return IsOnline
    End Function


End Module
End Namespace
