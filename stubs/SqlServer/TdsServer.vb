' Stand-in for Microsoft SQL Server on this machine: speaks TDS as the managed SqlClient uses it
' (PRELOGIN without encryption, LOGIN7 with one SQL login, SQL batches) on TCP 1433 and answers the
' SQL Browser protocol on UDP 1434, so that every HOST\INSTANCE name reaches it. Databases are
' kept in SQLite (Catalog.vb).
' Usage: SqlServer <datafolder> <login> <password> <productversion, e.g. 10.50.1600.1> [port]
' Only the server on the default port 1433 answers the SQL Browser; another one is reached as
' HOST,port.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module TdsServer

    Private Port As Integer = 1433
    Private sqllogin, sqlpassword, version As String

    Sub Main(args() As String)
        sqllogin = args(1)
        sqlpassword = args(2)
        version = args(3)
        If args.Length > 4 Then Port = Integer.Parse(args(4))
        Catalog.Open(args(0), version)
        If Port = 1433 Then
            Dim browser As New Thread(AddressOf Browse) With {.IsBackground = True}
            browser.Start()
        End If
        Dim listener As New TcpListener(IPAddress.Any, Port)
        listener.Start()
        Console.WriteLine("SqlServer {0}: data in {1}, port {2}", version, args(0), Port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>SQL Browser: every instance name is answered with this server's TCP port.</summary>
    Private Sub Browse()
        Dim udp As New UdpClient(New IPEndPoint(IPAddress.Any, 1434))
        Do
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim request As Byte() = udp.Receive(from)
            If request.Length = 0 OrElse request(0) < 2 OrElse request(0) > 4 Then Continue Do
            Dim instance As String = If(request(0) = 4, Encoding.ASCII.GetString(request, 1, request.Length - 1).TrimEnd(ChrW(0)), "MSSQLSERVER")
            Dim text As Byte() = Encoding.ASCII.GetBytes(String.Format("ServerName;{0};InstanceName;{1};IsClustered;No;Version;{2};tcp;{3};;", Dns.GetHostName(), instance, version, Port))
            Dim answer As New List(Of Byte) From {5, CByte(text.Length And &HFF), CByte(text.Length >> 8)}
            answer.AddRange(text)
            udp.Send(answer.ToArray(), answer.Count, from)
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Dim session As New Session
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim type As Byte
                    Dim message As Byte() = ReadMessage(stream, type)
                    If message Is Nothing Then Exit Do
                    Dim reply As New TokenWriter
                    Select Case type
                        Case &H12 : PreLogin(reply)
                        Case &H10 : If Not Login(message, session, reply) Then Send(stream, reply) : Exit Do
                        Case &H1 : Batch(message, session, reply)
                        ' SqlClient sends RPC requests for parameterized commands, and attention
                        ' messages to cancel. Both get an error here, whereas SQL Server runs the
                        ' RPC and acknowledges the attention.
                        Case Else
                            reply.ErrorToken(50000, 16, "The stand-in SQL Server does not take TDS message type " & type & ".")
                            reply.Done(&H2, 0, 0)
                    End Select
                    Send(stream, reply)
                Loop
            End Using
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("SqlServer: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>Reads the packets of one message up to the one marked end-of-message.</summary>
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New List(Of Byte)
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            message.AddRange(ReadExactly(stream, (header(2) * 256 + header(3)) - 8))
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(stream As Stream, count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim have As Integer = 0
        Do While have < count
            Dim n As Integer = stream.Read(data, have, count - have)
            If n = 0 Then Return Nothing
            have += n
        Loop
        Return data
    End Function

    ''' <summary>Sends a reply as tabular-result packets of at most 4096 bytes.</summary>
    Private Sub Send(stream As Stream, reply As TokenWriter)
        Dim data As Byte() = reply.ToArray()
        Dim offset As Integer = 0
        Dim packet As Byte = 1
        Do
            Dim size As Integer = Math.Min(4096 - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim total As Integer = size + 8
            stream.Write({4, CByte(If(last, 1, 0)), CByte(total >> 8), CByte(total And &HFF), 0, 0, packet, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packet = CByte((packet + 1) And &HFF)
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ''' <summary>Answers PRELOGIN: server version, encryption not supported, no instance check,
    ''' no MARS.</summary>
    Private Sub PreLogin(reply As TokenWriter)
        Dim v As Integer() = VersionParts()
        Dim options As Byte()() = {New Byte() {CByte(v(0)), CByte(v(1)), CByte(v(2) >> 8), CByte(v(2) And &HFF), 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            reply.Bytes(CByte(i), CByte(offset >> 8), CByte(offset And &HFF), CByte(options(i).Length >> 8), CByte(options(i).Length And &HFF))
            offset += options(i).Length
        Next
        reply.Bytes(&HFF)
        For Each o In options
            reply.Bytes(o)
        Next
    End Sub

    Private Function VersionParts() As Integer()
        Return version.Split("."c).Select(Function(p) Integer.Parse(p)).Concat({0, 0, 0}).ToArray()
    End Function

    ''' <summary>LOGIN7: the login and password that the server was started with; anything else,
    ''' Windows authentication included, is refused.</summary>
    Private Function Login(message As Byte(), session As Session, reply As TokenWriter) As Boolean
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, at), BitConverter.ToUInt16(message, at + 2) * 2)
        Dim user As String = field(40)
        Dim secret As Byte() = Encoding.Unicode.GetBytes(field(44))
        For i As Integer = 0 To secret.Length - 1
            Dim b As Integer = secret(i) Xor &HA5
            secret(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim given As String = Encoding.Unicode.GetString(secret)
        If user <> sqllogin OrElse given <> sqlpassword OrElse BitConverter.ToUInt16(message, 80) > 0 Then
            reply.ErrorToken(18456, 14, "Login failed for user '" & user & "'.")
            reply.Done(&H2, 0, 0)
            Return False
        End If
        session.Tds72 = BitConverter.ToUInt32(message, 4) >= &H72000000UI
        ' The client is always put in master. The database named in the LOGIN7 message is ignored,
        ' whereas SQL Server would open it.
        reply.EnvChange(1, "master", "master")
        Dim v As Integer() = VersionParts()
        Dim name As String = "Microsoft SQL Server"
        ' LOGINACK echoes the client's own TDS version back unchanged. SQL Server answers with the
        ' version it will speak, which can be lower than the client's.
        Dim tdsversion As Byte() = BitConverter.GetBytes(BitConverter.ToUInt32(message, 4)).Reverse().ToArray()
        reply.Bytes(&HAD)
        reply.WordLE(1 + 4 + 1 + name.Length * 2 + 4)
        reply.Bytes(1)
        reply.Bytes(tdsversion)
        reply.BVarChar(name)
        reply.Bytes(CByte(v(0)), CByte(v(1)), CByte(v(2) >> 8), CByte(v(2) And &HFF))
        ' The packet size is fixed at 4096 whatever the client asked for in LOGIN7, and Send
        ' splits replies at that size too.
        reply.EnvChange(4, "4096", "4096")
        reply.Done(0, 0, 0)
        Return True
    End Function

    ''' <summary>A SQL batch: its text follows the ALL_HEADERS block (TDS 7.2 and later).</summary>
    Private Sub Batch(message As Byte(), session As Session, reply As TokenWriter)
        Dim start As Integer = If(session.Tds72, CInt(BitConverter.ToUInt32(message, 0)), 0)
        Dim sql As String = Encoding.Unicode.GetString(message, start, message.Length - start)
        Console.WriteLine("{0} [{1}] {2}", Now.ToString("HH:mm:ss"), session.Database, sql)
        Catalog.Execute(sql, session, reply)
    End Sub

End Module

Public Class Session
    Public Database As String = "master"
    Public Tds72 As Boolean = True
End Class

''' <summary>Builds the tokens of a tabular result.</summary>
Public Class TokenWriter

    Private ReadOnly data As New List(Of Byte)

    Public Function ToArray() As Byte()
        Return data.ToArray()
    End Function

    Public Sub Bytes(ParamArray values() As Byte)
        data.AddRange(values)
    End Sub

    Public Sub WordLE(value As Integer)
        data.AddRange(BitConverter.GetBytes(CUShort(value)))
    End Sub

    Public Sub BVarChar(text As String)
        data.Add(CByte(text.Length))
        data.AddRange(Encoding.Unicode.GetBytes(text))
    End Sub

    Public Sub EnvChange(type As Byte, newvalue As String, oldvalue As String)
        Bytes(&HE3)
        WordLE(3 + (newvalue.Length + oldvalue.Length) * 2)
        Bytes(type)
        BVarChar(newvalue)
        BVarChar(oldvalue)
    End Sub

    Public Sub Done(status As Integer, command As Integer, rows As Long)
        Bytes(&HFD)
        WordLE(status)
        WordLE(command)
        data.AddRange(BitConverter.GetBytes(rows))
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Byte, message As String)
        Dim server As String = Dns.GetHostName()
        Bytes(&HAA)
        WordLE(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        data.AddRange(BitConverter.GetBytes(number))
        Bytes(1, severity)
        WordLE(message.Length)
        data.AddRange(Encoding.Unicode.GetBytes(message))
        BVarChar(server)
        ' The procedure name is always empty and the line number always 1, whereas SQL Server
        ' reports where in the batch the error was raised.
        BVarChar("")
        data.AddRange(BitConverter.GetBytes(1))
    End Sub

    ''' <summary>One result set: the column types follow the first value that is not null
    ''' (whole numbers as bigint, other numbers as float, Boolean as bit, the rest as nvarchar).</summary>
    Public Sub Result(names As IList(Of String), rows As IList(Of Object()), more As Boolean)
        Dim types(names.Count - 1) As Byte
        Bytes(&H81)
        WordLE(names.Count)
        For i As Integer = 0 To names.Count - 1
            ' Each column takes the type of its first non-null value, and a column whose values
            ' are all null becomes nvarchar. SQL Server sends each column's declared type.
            Dim sample As Object = rows.Select(Function(r) r(i)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull)
            data.AddRange(BitConverter.GetBytes(0))
            WordLE(1)
            If TypeOf sample Is Boolean Then
                types(i) = &H68 : Bytes(&H68, 1)
            ElseIf TypeOf sample Is Long OrElse TypeOf sample Is Integer OrElse TypeOf sample Is Short OrElse TypeOf sample Is Byte Then
                types(i) = &H26 : Bytes(&H26, 8)
            ElseIf TypeOf sample Is Double OrElse TypeOf sample Is Single OrElse TypeOf sample Is Decimal Then
                types(i) = &H6D : Bytes(&H6D, 8)
            Else
                types(i) = &HE7 : Bytes(&HE7) : WordLE(8000) : Bytes(&H9, &H4, &HD0, &H0, &H34)
            End If
            BVarChar(names(i))
        Next
        For Each row In rows
            Bytes(&HD1)
            For i As Integer = 0 To names.Count - 1
                Dim v As Object = row(i)
                Dim isnull As Boolean = v Is Nothing OrElse TypeOf v Is DBNull
                Select Case types(i)
                    Case &H68 : If isnull Then Bytes(0) Else Bytes(1, CByte(If(CBool(v), 1, 0)))
                    Case &H26 : If isnull Then Bytes(0) Else Bytes(8) : data.AddRange(BitConverter.GetBytes(CLng(v)))
                    Case &H6D : If isnull Then Bytes(0) Else Bytes(8) : data.AddRange(BitConverter.GetBytes(CDbl(v)))
                    Case Else
                        If isnull Then
                            WordLE(&HFFFF)
                        Else
                            Dim text As Byte() = Encoding.Unicode.GetBytes(CStr(v))
                            WordLE(text.Length)
                            data.AddRange(text)
                        End If
                End Select
            Next
        Next
        Done(If(more, &H11, &H10), &HC1, rows.Count)
    End Sub

End Class
