' Stand-in for the vendor's servers, on this machine (the host names are mapped to 127.0.0.1 by
' stubs/services): the install server, the runtime servers and the LocalDB download (https, port
' 443) and the registration service (https, port 1124).
' Usage: VendorServer <webroot> <certificate.pfx>
' Each host has a folder in <webroot>; a request for a file there gets that file, one for
' <name>.zip gets the folder <name> zipped, one for <name>.txt beside such a folder gets the time
' of its newest file, and the version file (config_*.txt) lists the folders as "id;name;file".
' The registration service hands out licence files: this stand-in always refuses.
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module VendorServer

    Private webroot As String

    Sub Main(args() As String)
        webroot = args(0)
        Dim cert As New X509Certificate2(args(1), "")
        Listen(443, cert)
        Listen(1124, cert)
        Console.WriteLine("VendorServer: serving " & webroot)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub Listen(port As Integer, cert As X509Certificate2)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim t As New Thread(
            Sub()
                Do
                    Dim client As TcpClient = listener.AcceptTcpClient()
                    Dim worker As New Thread(Sub() Serve(client, cert)) With {.IsBackground = True}
                    worker.Start()
                Loop
            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve(client As TcpClient, cert As X509Certificate2)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                If cert IsNot Nothing Then
                    Dim ssl As New SslStream(stream, False)
                    ssl.AuthenticateAsServer(cert, False, System.Security.Authentication.SslProtocols.Tls12, False)
                    stream = ssl
                End If
                Dim head As String = ReadHead(stream)
                Dim lines() As String = head.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim target As String = Uri.UnescapeDataString(lines(0).Split(" "c)(1).Split("?"c)(0))
                Dim host As String = lines.Where(Function(l) l.ToLower().StartsWith("host:")).Select(Function(l) l.Substring(5).Trim().Split(":"c)(0)).FirstOrDefault()
                Dim status As String = "200 OK"
                Dim body As Byte() = Answer(host, target)
                If body Is Nothing Then
                    status = "404 Not Found"
                    body = Encoding.UTF8.GetBytes("not found")
                End If
                Console.WriteLine("{0} {1}{2} -> {3}", Now.ToString("HH:mm:ss"), host, target, status)
                Dim header As Byte() = Encoding.ASCII.GetBytes(String.Format("HTTP/1.1 {0}{1}Content-Type: application/octet-stream{1}Content-Length: {2}{1}Connection: close{1}{1}", status, vbCrLf, body.Length))
                stream.Write(header, 0, header.Length)
                stream.Write(body, 0, body.Length)
                stream.Flush()
            End Using
        Catch ex As Exception
            Console.WriteLine("VendorServer: " & ex.Message)
        End Try
    End Sub

    Private Function ReadHead(stream As Stream) As String
        Dim head As New StringBuilder
        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit Do
            head.Append(ChrW(b))
        Loop
        Return head.ToString()
    End Function

    ''' <summary>The body for a request, or Nothing for a 404.</summary>
    Private Function Answer(host As String, target As String) As Byte()
        If host = "services.talmeria.example" Then Return Encoding.UTF8.GetBytes("ERROR")
        Dim local As String = Path.Combine(webroot, host) & target
        If File.Exists(local) Then Return File.ReadAllBytes(local)
        Dim folder As String = Path.Combine(Path.GetDirectoryName(local), Path.GetFileNameWithoutExtension(local))
        If Path.GetFileName(local) Like "config_*.txt" Then
            Dim lines = Directory.GetDirectories(Path.GetDirectoryName(local)).OrderBy(Function(d) d).Select(Function(d, i) String.Format("{0};{1};{1}.zip", i + 1, Path.GetFileName(d)))
            Return Encoding.UTF8.GetBytes(String.Join(vbLf, lines))
        End If
        If Not Directory.Exists(folder) Then Return Nothing
        If local.EndsWith(".txt") Then
            Return Encoding.UTF8.GetBytes(NewestWrite(folder).ToString("yyyy-MM-dd HH:mm:ss"))
        End If
        If local.EndsWith(".zip") Then
            Dim zippath As String = Path.Combine(Path.GetTempPath(), "vendorserver-" & Guid.NewGuid().ToString() & ".zip")
            ZipFile.CreateFromDirectory(folder, zippath, CompressionLevel.Fastest, False)
            Try
                Return File.ReadAllBytes(zippath)
            Finally
                File.Delete(zippath)
            End Try
        End If
        Return Nothing
    End Function

    Private Function NewestWrite(folder As String) As Date
        Return Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Select(Function(f) File.GetLastWriteTime(f)).DefaultIfEmpty(Directory.GetLastWriteTime(folder)).Max()
    End Function

End Module
