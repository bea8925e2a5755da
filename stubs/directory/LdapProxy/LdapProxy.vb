' Stand-in for the client side of Windows' ADSI (the LDAP provider behind System.DirectoryServices).
' ADSI turns a bare user name into DOMAIN\name before a simple bind and searches a serverless
' "LDAP://domain" path under the domain's naming context. Mono's System.DirectoryServices sends both
' as typed, so this proxy sits between it and Samba and does those two rewrites:
'   BindRequest, simple, name without "@", "\" or "=":   name -> DOMAIN\name
'   SearchRequest with base "" and scope not base:       base -> naming context
' Everything else passes through unchanged, in both directions.
' Usage: mono LdapProxy.exe [listenIp listenPort upstreamHost upstreamPort DOMAIN namingContext]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Each accepted connection gets its own background thread, which opens an upstream connection and
''' starts a second thread that copies replies back byte for byte. The forward loop reads one whole
''' LDAPMessage at a time with ReadMessage, passes it through Rewrite and writes the result
''' upstream; when either side closes, both sockets are closed. Rewrite finds the messageID and
''' protocolOp with ParseTlv and lets RewriteBind or RewriteSearch rebuild only the operation. It
''' then re-encodes the outer sequence with Encode, so its length matches the new content. Any parse
''' failure sends the message on as it was read.
''' </summary>
Module LdapProxy
    Private ListenIp As String = "127.0.0.2"
    Private ListenPort As Integer = 389
    Private UpHost As String = "127.0.0.1"
    Private UpPort As Integer = 389
    Private Domain As String = "AD"
    Private NamingContext As String = "DC=ad,DC=test"

    Sub Main(args As String())
        If args.Length >= 6 Then
            ListenIp = args(0) : ListenPort = Integer.Parse(args(1))
            UpHost = args(2) : UpPort = Integer.Parse(args(3))
            Domain = args(4) : NamingContext = args(5)
        End If
        Dim listener As New TcpListener(IPAddress.Parse(ListenIp), ListenPort)
        listener.Start()
        Console.WriteLine("LDAP proxy {0}:{1} -> {2}:{3}", ListenIp, ListenPort, UpHost, UpPort)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start(client)
        Loop
    End Sub

    Private Sub Serve(state As Object)
        Dim client As TcpClient = DirectCast(state, TcpClient)
        Dim upstream As TcpClient = Nothing
        Try
            upstream = New TcpClient(UpHost, UpPort)
            client.NoDelay = True : upstream.NoDelay = True
            Dim cs As NetworkStream = client.GetStream(), us As NetworkStream = upstream.GetStream()
            Dim up As TcpClient = upstream
            ' Replies go back untouched.
            Dim back As New Thread(Sub()
                                       Try
                                           us.CopyTo(cs)
                                       Catch
                                       End Try
                                       client.Close() : up.Close()
                                   End Sub)
            back.IsBackground = True
            back.Start()
            Do
                Dim msg As Byte() = ReadMessage(cs)
                If msg Is Nothing Then Exit Do
                msg = Rewrite(msg)
                us.Write(msg, 0, msg.Length)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
            ' One side closed the connection.
        Catch ex As Exception
            Console.Error.WriteLine("connection: " & ex.Message)
        End Try
        client.Close()
        If upstream IsNot Nothing Then upstream.Close()
    End Sub

    ' Reads one BER element (an LDAPMessage) whole; Nothing at end of stream.
    Private Function ReadMessage(s As Stream) As Byte()
        Dim tag As Integer = s.ReadByte()
        If tag < 0 Then Return Nothing
        Dim head As New MemoryStream()
        head.WriteByte(CByte(tag))
        Dim b As Integer = ReadByteOrThrow(s)
        head.WriteByte(CByte(b))
        Dim len As Long = b
        If (b And &H80) <> 0 Then
            Dim n As Integer = b And &H7F
            If n = 0 OrElse n > 4 Then Throw New IOException("unsupported BER length")
            len = 0
            For i As Integer = 1 To n
                b = ReadByteOrThrow(s)
                head.WriteByte(CByte(b))
                len = (len << 8) Or b
            Next
        End If
        Dim body(CInt(len) - 1) As Byte
        Dim got As Integer = 0
        While got < len
            Dim r As Integer = s.Read(body, got, CInt(len) - got)
            If r <= 0 Then Throw New EndOfStreamException()
            got += r
        End While
        head.Write(body, 0, body.Length)
        Return head.ToArray()
    End Function

    Private Function ReadByteOrThrow(s As Stream) As Integer
        Dim b As Integer = s.ReadByte()
        If b < 0 Then Throw New EndOfStreamException()
        Return b
    End Function

    ' One element inside a buffer: its tag, where its contents start, their length, where it ends.
    Private Structure Tlv
        Public Tag As Integer, Start As Integer, Length As Integer, [End] As Integer
    End Structure

    Private Function ParseTlv(buf As Byte(), pos As Integer) As Tlv
        Dim t As New Tlv With {.Tag = buf(pos)}
        Dim b As Integer = buf(pos + 1)
        Dim p As Integer = pos + 2
        If (b And &H80) = 0 Then
            t.Length = b
        Else
            For i As Integer = 1 To b And &H7F
                t.Length = (t.Length << 8) Or buf(p)
                p += 1
            Next
        End If
        t.Start = p
        t.End = p + t.Length
        If t.End > buf.Length Then Throw New InvalidDataException("BER element overruns its message")
        Return t
    End Function

    Private Function Encode(tag As Integer, content As Byte()) As Byte()
        Dim ms As New MemoryStream()
        ms.WriteByte(CByte(tag))
        Dim n As Integer = content.Length
        If n < &H80 Then
            ms.WriteByte(CByte(n))
        Else
            Dim lenBytes As New List(Of Byte)
            While n > 0
                lenBytes.Insert(0, CByte(n And &HFF))
                n >>= 8
            End While
            ms.WriteByte(CByte(&H80 Or lenBytes.Count))
            ms.Write(lenBytes.ToArray(), 0, lenBytes.Count)
        End If
        ms.Write(content, 0, content.Length)
        Return ms.ToArray()
    End Function

    Private Function Slice(buf As Byte(), from As Integer, [to] As Integer) As Byte()
        Dim r([to] - from - 1) As Byte
        Array.Copy(buf, from, r, 0, r.Length)
        Return r
    End Function

    ' LDAPMessage ::= SEQUENCE { messageID INTEGER, protocolOp CHOICE, controls [0] OPTIONAL }
    Private Function Rewrite(msg As Byte()) As Byte()
        Try
            Dim outer As Tlv = ParseTlv(msg, 0)
            If outer.Tag <> &H30 Then Return msg
            Dim id As Tlv = ParseTlv(msg, outer.Start)
            Dim op As Tlv = ParseTlv(msg, id.End)
            Dim newOp As Byte() = Nothing
            If op.Tag = &H60 Then newOp = RewriteBind(msg, op)
            If op.Tag = &H63 Then newOp = RewriteSearch(msg, op)
            If newOp Is Nothing Then Return msg
            Dim ms As New MemoryStream()
            ms.Write(msg, outer.Start, id.End - outer.Start)
            ms.Write(newOp, 0, newOp.Length)
            ms.Write(msg, op.End, outer.End - op.End)
            Return Encode(&H30, ms.ToArray())
        Catch ex As Exception
            Console.Error.WriteLine("left as sent: " & ex.Message)
            Return msg
        End Try
    End Function

    ' BindRequest ::= [APPLICATION 0] SEQUENCE { version INTEGER, name OCTET STRING, simple [0] ... }
    Private Function RewriteBind(msg As Byte(), op As Tlv) As Byte()
        Dim ver As Tlv = ParseTlv(msg, op.Start)
        Dim name As Tlv = ParseTlv(msg, ver.End)
        Dim auth As Tlv = ParseTlv(msg, name.End)
        If auth.Tag <> &H80 OrElse name.Length = 0 Then Return Nothing
        Dim user As String = Encoding.UTF8.GetString(msg, name.Start, name.Length)
        If user.IndexOfAny({"@"c, "\"c, "="c}) >= 0 Then Return Nothing
        Dim ms As New MemoryStream()
        ms.Write(msg, op.Start, ver.End - op.Start)
        Dim newName As Byte() = Encode(&H4, Encoding.UTF8.GetBytes(Domain & "\" & user))
        ms.Write(newName, 0, newName.Length)
        ms.Write(msg, name.End, op.End - name.End)
        Return Encode(op.Tag, ms.ToArray())
    End Function

    ' SearchRequest ::= [APPLICATION 3] SEQUENCE { baseObject OCTET STRING, scope ENUMERATED, ... }
    Private Function RewriteSearch(msg As Byte(), op As Tlv) As Byte()
        Dim base As Tlv = ParseTlv(msg, op.Start)
        Dim scope As Tlv = ParseTlv(msg, base.End)
        If base.Length <> 0 OrElse (scope.Length = 1 AndAlso msg(scope.Start) = 0) Then Return Nothing
        Dim ms As New MemoryStream()
        Dim newBase As Byte() = Encode(&H4, Encoding.UTF8.GetBytes(NamingContext))
        ms.Write(newBase, 0, newBase.Length)
        ms.Write(msg, base.End, op.End - base.End)
        Return Encode(op.Tag, ms.ToArray())
    End Function
End Module
