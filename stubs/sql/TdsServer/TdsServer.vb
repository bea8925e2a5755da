' Stand-in for Microsoft SQL Server: a small TDS 7.4 server on 127.0.0.1 that hands the SQL to
' SQLite (Mono.Data.Sqlite). It answers what System.Data.SqlClient and the "SQL Server" browse
' driver (stubs/sql/browse) send: PRELOGIN (no encryption), LOGIN7 with a SQL login checked
' against logins.txt or Windows login (SSPI: SPNEGO/NTLM verified by GSSAPI with gss-ntlmssp against
' $NTLM_USER_FILE), SQL batches run on <data>/<database>.db, "use", "exec sp_help [T]",
' INFORMATION_SCHEMA.TABLES and sys.databases. Every column is sent as NVARCHAR.
' Usage: mono TdsServer.exe dataDir seedDir loginsFile [port]
'   Each seedDir/<db>.sql creates <dataDir>/<db>.db when that file is missing.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Module TdsServer
    Private DataDir As String
    Private LoginsFile As String
    Friend Const PacketSize As Integer = 4096

    Sub Main(args As String())
        DataDir = Path.GetFullPath(args(0))
        LoginsFile = args(2)
        Dim port As Integer = If(args.Length > 3, Integer.Parse(args(3)), 1433)
        Directory.CreateDirectory(DataDir)
        For Each f In Directory.GetFiles(args(1), "*.sql")
            Dim db = Path.Combine(DataDir, Path.GetFileNameWithoutExtension(f) & ".db")
            If File.Exists(db) Then Continue For
            Using c As New SqliteConnection("Data Source=" & db & ";Version=3"), cmd As New SqliteCommand(File.ReadAllText(f), c)
                c.Open() : cmd.ExecuteNonQuery()
            End Using
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("TdsServer listening on 127.0.0.1:" & port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using s As New Session(client.GetStream())
                s.Run()
            End Using
        Catch ex As Exception
            Console.WriteLine("connection ended: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>The databases: one SQLite file per database in the data folder.</summary>
    Friend Function DatabaseNames() As List(Of String)
        Dim l As New List(Of String)
        For Each f In Directory.GetFiles(DataDir, "*.db")
            l.Add(Path.GetFileNameWithoutExtension(f))
        Next
        l.Sort(StringComparer.OrdinalIgnoreCase)
        Return l
    End Function

    Friend Function CheckSqlLogin(user As String, pw As String) As Boolean
        For Each line In File.ReadAllLines(LoginsFile)
            Dim p = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If p.Length = 2 AndAlso Not p(0).StartsWith("#") AndAlso
                String.Equals(p(0), user, StringComparison.OrdinalIgnoreCase) AndAlso p(1) = pw Then Return True
        Next
        Return False
    End Function

    Friend Function DbPath(name As String) As String
        For Each n In DatabaseNames()
            If String.Equals(n, name, StringComparison.OrdinalIgnoreCase) Then Return Path.Combine(DataDir, n & ".db")
        Next
        Return Nothing
    End Function

    ' GSSAPI acceptor (MIT libgssapi with the gss-ntlmssp mechanism) for Windows logins.
    <StructLayout(LayoutKind.Sequential)>
    Friend Structure GssBuffer
        Public Length As IntPtr
        Public Value As IntPtr
    End Structure
    <DllImport("libgssapi_krb5.so.2")>
    Friend Function gss_accept_sec_context(ByRef minor As UInteger, ByRef ctx As IntPtr, cred As IntPtr, ByRef input As GssBuffer,
        chan As IntPtr, ByRef srcName As IntPtr, mech As IntPtr, ByRef output As GssBuffer, flags As IntPtr, timeRec As IntPtr,
        deleg As IntPtr) As UInteger
    End Function
    <DllImport("libgssapi_krb5.so.2")>
    Friend Function gss_display_name(ByRef minor As UInteger, name As IntPtr, ByRef buf As GssBuffer, nameType As IntPtr) As UInteger
    End Function
    <DllImport("libgssapi_krb5.so.2")>
    Friend Function gss_release_buffer(ByRef minor As UInteger, ByRef buf As GssBuffer) As UInteger
    End Function
    <DllImport("libgssapi_krb5.so.2")>
    Friend Function gss_delete_sec_context(ByRef minor As UInteger, ByRef ctx As IntPtr, output As IntPtr) As UInteger
    End Function
End Module

''' <summary>One client connection: TDS packets in, token streams out.</summary>
Friend Class Session
    Implements IDisposable
    Private ReadOnly Net As Stream
    Private Db As SqliteConnection
    Private DbName As String = "master"
    Private LoginDb As String = "master"
    Private LoginName As String
    Private Gss As IntPtr = IntPtr.Zero
    Private ReadOnly Out As New MemoryStream
    Private ReadOnly W As New BinaryWriter(Out, Encoding.Unicode)

    Public Sub New(stream As Stream)
        Net = stream
    End Sub

    Public Sub Run()
        Dim type As Byte, status As Byte
        Do
            Dim msg = ReadMessage(type, status)
            If msg Is Nothing Then Return
            Select Case type
                Case &H12 : PreLogin()
                Case &H10 : Login7(msg)
                Case &H11 : Accept(msg)
                Case &H1
                    If LoginName Is Nothing Then Return
                    ' When the reset-connection status bit is set, only the login database is
                    ' opened again. SET options are never applied, so there are none to reset. SQL
                    ' Server resets the rest of the session state as well.
                    If (status And &H8) <> 0 AndAlso Not String.Equals(DbName, LoginDb, StringComparison.OrdinalIgnoreCase) Then OpenDb(LoginDb)
                    Dim skip = BitConverter.ToInt32(msg, 0) ' ALL_HEADERS
                    Batch(Encoding.Unicode.GetString(msg, skip, msg.Length - skip))
                Case &H6 : Done(&H20, 0, 0) ' attention
                ' A packet of any other type gets error 50000. This includes RPC requests, which
                ' SqlClient sends for parameterized commands and which SQL Server runs as
                ' procedure calls.
                Case Else
                    ErrorToken(50000, 16, "This stand-in answers SQL batches only.") : Done(2, 0, 0)
            End Select
            Send(4)
        Loop
    End Sub

    ' ---- packets ----
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim r = Net.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    ''' <summary>Sends what the tokens wrote to Out as one message, split into packets.</summary>
    Private Sub Send(type As Byte)
        W.Flush()
        Dim data = Out.ToArray()
        Out.SetLength(0)
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(PacketSize - 8, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim p(n + 7) As Byte
            ' Header bytes 4 and 5 stay zero, so no SPID is sent. SQL Server puts the session's
            ' SPID there.
            p(0) = type : p(1) = If(last, CByte(1), CByte(0)) : p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And 255)
            p(6) = CByte(id And 255)
            Buffer.BlockCopy(data, pos, p, 8, n)
            Net.Write(p, 0, p.Length)
            pos += n : id += 1
        Loop Until pos >= data.Length
        Net.Flush()
    End Sub

    ' ---- tokens ----
    Private Sub BVarChar(s As String)
        W.Write(CByte(s.Length)) : W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>Writes a token whose body starts with its USHORT length.</summary>
    Private Sub Sized(token As Byte, body As Action(Of BinaryWriter))
        Dim ms As New MemoryStream, bw As New BinaryWriter(ms)
        body(bw) : bw.Flush()
        W.Write(token) : W.Write(CUShort(ms.Length)) : W.Write(ms.ToArray())
    End Sub

    Private Shared Sub BVar(bw As BinaryWriter, s As String)
        bw.Write(CByte(s.Length)) : bw.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub ErrorToken(number As Integer, cls As Byte, text As String)
        Sized(&HAA, Sub(bw)
                        bw.Write(number) : bw.Write(CByte(1)) : bw.Write(cls)
                        bw.Write(CUShort(text.Length)) : bw.Write(Encoding.Unicode.GetBytes(text))
                        BVar(bw, "localhost") : BVar(bw, "") : bw.Write(1)
                    End Sub)
    End Sub

    Private Sub EnvChange(kind As Byte, newValue As String, oldValue As String)
        Sized(&HE3, Sub(bw)
                        bw.Write(kind) : BVar(bw, newValue) : BVar(bw, oldValue)
                    End Sub)
    End Sub

    Private Sub Done(status As Integer, curCmd As Integer, rows As Long)
        W.Write(CByte(&HFD)) : W.Write(CUShort(status)) : W.Write(CUShort(curCmd)) : W.Write(rows)
    End Sub

    Private Sub ResultSet(names As IList(Of String), rows As IEnumerable(Of String()))
        W.Write(CByte(&H81)) : W.Write(CUShort(names.Count))
        For Each n In names
            W.Write(0UI) : W.Write(CUShort(1)) ' user type, flags: nullable
            W.Write(CByte(&HE7)) : W.Write(CUShort(8000)) ' NVARCHAR(4000)
            W.Write(New Byte() {&H9, &H4, &HD0, &H0, &H34}) ' collation
            BVarChar(n)
        Next
        Dim count As Long = 0
        For Each r In rows
            W.Write(CByte(&HD1))
            For Each v In r
                If v Is Nothing Then
                    W.Write(CUShort(&HFFFF))
                Else
                    ' Every value arrives as an invariant-culture string and is cut to 4000
                    ' characters. SQL Server sends each column with its own type and does not cut
                    ' longer values.
                    Dim b = Encoding.Unicode.GetBytes(If(v.Length > 4000, v.Substring(0, 4000), v))
                    W.Write(CUShort(b.Length)) : W.Write(b)
                End If
            Next
            count += 1
        Next
        Done(&H11, &HC1, count) ' MORE | COUNT; the batch ends with a final DONE
    End Sub

    ' ---- login ----
    Private Sub PreLogin()
        ' Options VERSION, ENCRYPTION, INSTOPT, MARS (type, offset, length), terminator, then values:
        ' version 15.0.2000, ENCRYPT_NOT_SUP, no instance, MARS off.
        Dim opts = New Byte(,) {{0, 6}, {1, 1}, {2, 1}, {4, 1}}
        Dim off = 4 * 5 + 1
        For i = 0 To 3
            W.Write(opts(i, 0)) : W.Write(CByte(0)) : W.Write(CByte(off)) : W.Write(CByte(0)) : W.Write(opts(i, 1))
            off += opts(i, 1)
        Next
        W.Write(CByte(&HFF))
        W.Write(New Byte() {15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Shared Function Field(m As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(m, at), len = BitConverter.ToUInt16(m, at + 2)
        Return Encoding.Unicode.GetString(m, off, len * 2)
    End Function

    Private Sub Login7(m As Byte())
        Dim wanted = Field(m, 68)
        If (m(25) And &H80) <> 0 Then ' fIntSecurity: SSPI data follows
            LoginDb = wanted
            Dim off = BitConverter.ToUInt16(m, 78), len As Integer = BitConverter.ToUInt16(m, 80)
            If len = &HFFFF Then len = BitConverter.ToInt32(m, 90)
            Dim token(len - 1) As Byte
            Buffer.BlockCopy(m, off, token, 0, len)
            Accept(token)
            Return
        End If
        Dim user = Field(m, 40)
        Dim pwOff = BitConverter.ToUInt16(m, 44), pwLen = BitConverter.ToUInt16(m, 46) * 2
        Dim pw(pwLen - 1) As Byte
        For i = 0 To pwLen - 1
            Dim b = m(pwOff + i) Xor &HA5
            pw(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        If Not CheckSqlLogin(user, Encoding.Unicode.GetString(pw)) Then
            LoginFailed(user) : Return
        End If
        LoginDb = wanted
        Complete(user)
    End Sub

    Private Sub LoginFailed(user As String)
        ErrorToken(18456, 14, "Login failed for user '" & user & "'.") : Done(2, 0, 0)
    End Sub

    ''' <summary>One GSSAPI step; NTLM is verified by gss-ntlmssp against $NTLM_USER_FILE.</summary>
    Private Sub Accept(token As Byte())
        Dim minor As UInteger, src As IntPtr, outBuf As GssBuffer
        Dim inBuf As GssBuffer
        Dim h = GCHandle.Alloc(token, GCHandleType.Pinned)
        Dim major As UInteger
        Try
            inBuf.Length = New IntPtr(token.Length) : inBuf.Value = h.AddrOfPinnedObject()
            major = gss_accept_sec_context(minor, Gss, IntPtr.Zero, inBuf, IntPtr.Zero, src, IntPtr.Zero, outBuf, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        Finally
            h.Free()
        End Try
        If (major And &HFFFF0000UI) <> 0 Then
            Console.WriteLine("Windows login refused: GSS major " & Hex(major) & " minor " & Hex(minor))
            If Gss <> IntPtr.Zero Then gss_delete_sec_context(minor, Gss, IntPtr.Zero)
            LoginFailed("") : Return
        End If
        If major = 1 Then ' CONTINUE_NEEDED: hand the challenge to the client
            Dim b(outBuf.Length.ToInt32() - 1) As Byte
            Marshal.Copy(outBuf.Value, b, 0, b.Length)
            gss_release_buffer(minor, outBuf)
            W.Write(CByte(&HED)) : W.Write(CUShort(b.Length)) : W.Write(b)
            Return
        End If
        If outBuf.Value <> IntPtr.Zero Then gss_release_buffer(minor, outBuf)
        Dim nameBuf As GssBuffer
        gss_display_name(minor, src, nameBuf, IntPtr.Zero)
        Dim name = Marshal.PtrToStringAnsi(nameBuf.Value, nameBuf.Length.ToInt32()).TrimEnd(ChrW(0))
        gss_release_buffer(minor, nameBuf)
        gss_delete_sec_context(minor, Gss, IntPtr.Zero)
        Complete(name)
    End Sub

    Private Sub Complete(user As String)
        If String.IsNullOrEmpty(LoginDb) Then LoginDb = "master"
        If Not OpenDb(LoginDb) Then
            ErrorToken(18456, 14, "Cannot open database """ & LoginDb & """ requested by the login. The login failed.")
            Done(2, 0, 0) : Return
        End If
        LoginName = user
        EnvChange(1, DbName, "master")
        Sized(&HAD, Sub(bw)
                        bw.Write(CByte(1)) : bw.Write(New Byte() {&H74, 0, 0, 4})
                        BVar(bw, "Microsoft SQL Server") : bw.Write(New Byte() {15, 0, 7, &HD0})
                    End Sub)
        ' The packet size reported here is always 4096, and the size the client asks for in LOGIN7
        ' is ignored. SQL Server answers with the size it agrees to.
        EnvChange(4, PacketSize.ToString(), PacketSize.ToString())
        Done(0, 0, 0)
        Console.WriteLine("login " & user & " to " & DbName)
    End Sub

    Private Function OpenDb(name As String) As Boolean
        ' master is an empty in-memory SQLite database, so none of SQL Server's system objects
        ' exist there. The database list built at 850 names only the .db files, so master itself
        ' is not in it.
        Dim p = If(String.Equals(name, "master", StringComparison.OrdinalIgnoreCase), ":memory:", DbPath(name))
        If p Is Nothing Then Return False
        If Db IsNot Nothing Then Db.Dispose()
        Db = New SqliteConnection("Data Source=" & p & ";Version=3")
        Db.Open()
        DbName = If(p = ":memory:", "master", Path.GetFileNameWithoutExtension(p))
        Return True
    End Function

    ' ---- SQL ----
    Private Shared Function Unquote(name As String) As String
        name = name.Trim()
        If name.StartsWith("[") AndAlso name.EndsWith("]") Then Return name.Substring(1, name.Length - 2).Replace("]]", "]")
        If name.StartsWith("'") AndAlso name.EndsWith("'") Then Return name.Substring(1, name.Length - 2).Replace("''", "'")
        Return name
    End Function

    Private Sub Batch(sql As String)
        Dim t = sql.Trim().TrimEnd(";"c).Trim()
        Dim m = Regex.Match(t, "^use\s+(.+)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            Dim old = DbName
            If OpenDb(Unquote(m.Groups(1).Value)) Then
                EnvChange(1, DbName, old) : Done(0, 0, 0)
            Else
                ErrorToken(911, 16, "Database '" & Unquote(m.Groups(1).Value) & "' does not exist. Make sure that the name is entered correctly.")
                Done(2, 0, 0)
            End If
            Return
        End If
        ' The regex needs an object name. A bare sp_help, which lists all objects on SQL Server,
        ' goes to SQLite instead and comes back as an error.
        m = Regex.Match(t, "^(exec(ute)?\s+)?sp_help\s+(.+)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then SpHelp(Unquote(m.Groups(3).Value)) : Return
        ' A SET statement only gets a DONE here. SQL Server applies it to the session.
        If Regex.IsMatch(t, "^set\s", RegexOptions.IgnoreCase) Then Done(0, 0, 0) : Return
        Try
            Using cmd As New SqliteCommand(Translate(t), Db), r = cmd.ExecuteReader()
                Do
                    If r.FieldCount > 0 Then
                        Dim names As New List(Of String)
                        For i = 0 To r.FieldCount - 1 : names.Add(r.GetName(i)) : Next
                        ResultSet(names, Rows(r))
                    End If
                Loop While r.NextResult()
                Done(&H10, &HC1, Math.Max(r.RecordsAffected, 0))
            End Using
        Catch ex As SqliteException
            Dim missing = Regex.Match(ex.Message, "no such table: (\S+)")
            If missing.Success Then
                ErrorToken(208, 16, "Invalid object name '" & missing.Groups(1).Value & "'.")
            Else
                ErrorToken(102, 16, ex.Message.Replace(ControlChars.Lf, " "))
            End If
            Done(2, 0, 0)
        End Try
    End Sub

    Private Shared Iterator Function Rows(r As SqliteDataReader) As IEnumerable(Of String())
        While r.Read()
            Dim v(r.FieldCount - 1) As String
            For i = 0 To r.FieldCount - 1
                v(i) = If(r.IsDBNull(i), Nothing, Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))
            Next
            Yield v
        End While
    End Function

    ''' <summary>Maps the SQL Server catalog views the callers use onto SQLite.</summary>
    Private Function Translate(sql As String) As String
        sql = Regex.Replace(sql, "\bINFORMATION_SCHEMA\.TABLES\b",
            "(select '" & DbName.Replace("'", "''") & "' as TABLE_CATALOG, 'dbo' as TABLE_SCHEMA, name as TABLE_NAME, " &
            "case type when 'view' then 'VIEW' else 'BASE TABLE' end as TABLE_TYPE from sqlite_master " &
            "where type in ('table','view') and name not like 'sqlite%')", RegexOptions.IgnoreCase)
        Dim dbs As New List(Of String)
        For Each n In DatabaseNames() : dbs.Add("select '" & n.Replace("'", "''") & "' as name") : Next
        Return Regex.Replace(sql, "\b(master\.)?(sys\.databases|dbo\.sysdatabases|\.sysdatabases)\b",
            "(" & String.Join(" union all ", dbs) & ")", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>sp_help: the object, then its columns (names in the first column).</summary>
    Private Sub SpHelp(table As String)
        Dim cols As New List(Of String())
        Using cmd As New SqliteCommand("select name, type, ""notnull"" from pragma_table_info(@t)", Db)
            cmd.Parameters.AddWithValue("@t", table)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim type = If(r.GetString(1) = "", "nvarchar", r.GetString(1).ToLowerInvariant())
                    cols.Add(New String() {r.GetString(0), type, "no", "8000", If(Convert.ToInt64(r.GetValue(2)) = 0, "yes", "no")})
                End While
            End Using
        End Using
        If cols.Count = 0 Then
            ErrorToken(15009, 16, "The object '" & table & "' does not exist in database '" & DbName & "' or is invalid for this operation.")
            Done(2, 0, 0) : Return
        End If
        ' Only the object and column result sets are sent, with no created time, and every column
        ' reports Length 8000. SQL Server also returns sets for identity, rowguidcol, filegroup,
        ' indexes and constraints.
        ResultSet({"Name", "Owner", "Type", "Created_datetime"}, {New String() {table, "dbo", "user table", ""}})
        ResultSet({"Column_name", "Type", "Computed", "Length", "Nullable"}, cols)
        Done(0, 0, 0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Db IsNot Nothing Then Db.Dispose()
        If Gss <> IntPtr.Zero Then
            Dim minor As UInteger
            gss_delete_sec_context(minor, Gss, IntPtr.Zero)
        End If
    End Sub
End Class
