' Stand-in for the web servers that the program reaches (the update archives on updates.example,
' the online check on mobileservices.ixteria.at, the fixed address of the proxy dialog's test
' button) and for the user's HTTP proxy, so that no request leaves this machine. It listens on
' 127.0.0.1:PORT as a proxy: plain requests and CONNECT tunnels, whatever host they name, are
' answered with the files of FOLDER; in a tunnel it is the HTTPS server, with a certificate that it
' makes at its first start in ~/.config/webstub (openssl, subjectAltName for those host names)
' and trusts for Mono (cert-sync --user).
' Usage: mono WebStub.exe FOLDER PORT
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Public Module WebStub

    Private folder As String
    Private certificate As X509Certificate2

    Sub Main(ByVal args() As String)
        folder = Path.GetFullPath(args(0))
        certificate = MakeCertificate()
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Console.WriteLine("WebStub: {0} auf 127.0.0.1:{1}", folder, args(1))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            ThreadPool.QueueUserWorkItem(Sub() Serve(client))
        Loop
    End Sub

    Private Function MakeCertificate() As X509Certificate2
        ' One certificate for the user: cert-sync keeps only the certificate it was last given for a
        ' name, so every start trusts the same one.
        Dim directory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "webstub")
        IO.Directory.CreateDirectory(directory)
        If Not File.Exists(Path.Combine(directory, "webstub.pfx")) Then
            Run(directory, "openssl", "req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=updates.example -addext subjectAltName=DNS:updates.example,DNS:mobileservices.ixteria.at -keyout webstub.key -out webstub.pem")
            Run(directory, "openssl", "pkcs12 -export -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1 -passout pass: -inkey webstub.key -in webstub.pem -out webstub.pfx")
        End If
        Run(directory, "cert-sync", "--quiet --user webstub.pem")
        Return New X509Certificate2(Path.Combine(directory, "webstub.pfx"), "")
    End Function

    Private Sub Run(ByVal directory As String, ByVal command As String, ByVal arguments As String)
        Dim process As Process = Process.Start(New ProcessStartInfo(command, arguments) With {.WorkingDirectory = directory, .UseShellExecute = False})
        process.WaitForExit()
        If process.ExitCode <> 0 Then Throw New Exception(command & " " & arguments)
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Dim stream As Stream = client.GetStream()
            Dim request() As String = ReadRequest(stream)
            If request(0) = "CONNECT" Then
                Write(stream, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                Dim tunnel As New SslStream(stream)
                tunnel.AuthenticateAsServer(certificate)
                stream = tunnel
                request = ReadRequest(stream)
            End If

            ' The path of "GET http://host/path" (a proxy's request) or of "GET /path".
            Dim file As String = Path.Combine(folder, New Uri(New Uri("http://host/"), request(1)).AbsolutePath.TrimStart("/"c))
            Dim found As Boolean = IO.File.Exists(file)
            Write(stream, "HTTP/1.1 " & If(found, "200 OK", "404 Not Found") & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                  "Content-Length: " & If(found, New FileInfo(file).Length, 0) & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            If found Then
                Using body As FileStream = IO.File.OpenRead(file)
                    body.CopyTo(stream)
                End Using
            End If
            stream.Flush()
        Catch ex As Exception
            Console.WriteLine("WebStub: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ' Reads the head of a request up to its empty line; returns the words of its first line.
    Private Function ReadRequest(ByVal stream As Stream) As String()
        Dim head As New StringBuilder
        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit Do
            head.Append(ChrW(b))
        Loop
        Return head.ToString().Split(" "c)
    End Function

    Private Sub Write(ByVal stream As Stream, ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
