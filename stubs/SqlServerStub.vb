' Stand-in for Microsoft SQL Server, which can't be had here: a small TDS server on 127.0.0.1 that
' answers only the statements RenmeTia sends, on database files in a data folder (NAME.mdf, with its
' log NAME_log.ldf). SQL logins come from logins.txt there, one "name password" a line; a Windows
' login's token is checked against the keytab named in KRB5_KTNAME.
' Usage: SqlServerStub DATA_FOLDER [PORT]; an empty folder gets databases of the stand-in's making.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Module SqlServerStub
    Const Bracketed As String = "\[((?:[^\]]|\]\])*)\]"
    Dim Data As String

    Sub Main(args As String())
        Data = Path.GetFullPath(args(0))
        If Not File.Exists(Path.Combine(Data, "master.mdf")) Then Seed()
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 1433))
        listener.Start()
        Console.WriteLine("SqlServerStub on " & listener.LocalEndpoint.ToString() & ", data in " & Data)
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
        Loop
    End Sub

    ' The system databases, a sample one and two user ones, each file records followed by free space.
    Sub Seed()
        Directory.CreateDirectory(Data)
        Dim records(16383) As Byte
        For i = 0 To 8191
            records(i) = CByte(i Mod 255 + 1)
        Next
        For Each db In {"master", "model", "msdb", "tempdb", "pubs", "Sales", "Stock"}
            File.WriteAllBytes(Path.Combine(Data, db & ".mdf"), records)
            File.WriteAllBytes(Path.Combine(Data, db & "_log.ldf"), records)
        Next
        File.WriteAllText(Path.Combine(Data, "logins.txt"), "sa LogTool2026" & vbLf)
    End Sub

    ' Each connection keeps its socket until the client closes it, as the client's pool expects.
    Sub Serve(client As TcpClient)
        Using client
            Dim s = client.GetStream()
            Try
                Do
                    Dim type As Byte, m = Receive(s, type)
                    Select Case type
                        Case &H12 ' PRELOGIN: VERSION 16.0, ENCRYPTION 2 (not supported)
                            Send(s, {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 16, 0, 0, 0, 0, 0, 2})
                        Case &H10
                            Send(s, Login(m))
                        Case &H1 ' SQL batch: ALL_HEADERS, whose first DWORD is their length, then the text
                            Dim skip = BitConverter.ToInt32(m, 0)
                            Send(s, Batch(Encoding.Unicode.GetString(m, skip, m.Length - skip)))
                        Case &H6 ' attention
                            Dim w As New MemoryStream()
                            Done(w, &H20)
                            Send(s, w.ToArray())
                    End Select
                Loop
            Catch e As IOException
            End Try
        End Using
    End Sub

    Function Receive(s As Stream, ByRef type As Byte) As Byte()
        Dim m As New MemoryStream(), head(7) As Byte
        Do
            s.ReadExactly(head, 0, 8)
            type = head(0)
            Dim body(head(2) * 256 + head(3) - 9) As Byte
            s.ReadExactly(body, 0, body.Length)
            m.Write(body, 0, body.Length)
        Loop Until (head(1) And 1) = 1
        Return m.ToArray()
    End Function

    Sub Send(s As Stream, data As Byte())
        Dim off = 0
        Do
            Dim n = Math.Min(4088, data.Length - off)
            s.Write({4, CByte(If(off + n = data.Length, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, 1, 0}, 0, 8)
            s.Write(data, off, n)
            off += n
        Loop Until off = data.Length
    End Sub

    Function Login(m As Byte()) As Byte()
        Dim w As New MemoryStream(), user = Encoding.Unicode.GetString(m, U16(m, 40), U16(m, 42) * 2), ok As Boolean
        If (m(25) And &H80) <> 0 Then
            user = ""
            Dim status As NegotiateAuthenticationStatusCode
            Using auth As New NegotiateAuthentication(New NegotiateAuthenticationServerOptions())
                auth.GetOutgoingBlob(Convert.ToBase64String(m, U16(m, 78), U16(m, 80)), status)
            End Using
            ok = status = NegotiateAuthenticationStatusCode.Completed
        Else
            ' Each password byte was sent with its nibbles swapped, then XOR A5.
            Dim pwd(U16(m, 46) * 2 - 1) As Byte
            For i = 0 To pwd.Length - 1
                Dim b = m(U16(m, 44) + i) Xor &HA5
                pwd(i) = CByte((b And 15) << 4 Or b >> 4)
            Next
            ok = File.ReadAllLines(Path.Combine(Data, "logins.txt")).Contains(user & " " & Encoding.Unicode.GetString(pwd))
        End If
        If Not ok Then
            ErrorToken(w, 18456, $"Login failed for user '{user}'.", 14)
        Else
            Database(w, "master")
            Dim prog = Encoding.Unicode.GetBytes("SqlServerStub")
            Token(w, &HAD, {1, &H74, 0, 0, 4, CByte(prog.Length \ 2)}, prog, {16, 0, 0, 0}) ' LOGINACK, TDS 7.4
            Done(w, 0)
        End If
        Return w.ToArray()
    End Function

    Function Batch(text As String) As Byte()
        Dim w As New MemoryStream()
        Dim statements = Regex.Matches(text, "(?:\[(?:[^\]]|\]\])*\]|[^;\[])+").Select(Function(x) x.Value.Trim()).Where(Function(x) x <> "").ToList()
        For i = 0 To statements.Count - 1
            Dim more = If(i < statements.Count - 1, 1, 0), st = statements(i), m As Match
            Try
                m = Regex.Match(st, "^use\s+" & Bracketed & "$", RegexOptions.IgnoreCase)
                If m.Success Then
                    Database(w, Need(m))
                    Done(w, more)
                    Continue For
                End If
                If Regex.IsMatch(st, "^select\s+name\s+from\s+master\.\.sysdatabases\s+order\s+by\s+name\s+asc$", RegexOptions.IgnoreCase) Then
                    Dim names = Directory.GetFiles(Data, "*.mdf").Select(Function(f) Path.GetFileNameWithoutExtension(f)).Order(StringComparer.OrdinalIgnoreCase).ToList()
                    ' COLMETADATA: one NVARCHAR(128) column "name", collation Latin1_General_CI_AS
                    Token(w, &H81, {1, 0, 0, 0, 0, 0, 0, 0, &HE7, 0, 1, 9, 4, &HD0, 0, &H34, 4}, Encoding.Unicode.GetBytes("name"))
                    For Each n In names
                        Token(w, &HD1, BitConverter.GetBytes(CShort(n.Length * 2)), Encoding.Unicode.GetBytes(n))
                    Next
                    Done(w, &H10 Or more, &HC1, names.Count)
                    Continue For
                End If
                m = Regex.Match(st, "^backup\s+log\s+" & Bracketed & "\s+with\s+no_log$", RegexOptions.IgnoreCase)
                If m.Success Then
                    ' The log's records are dropped: the whole file becomes free space.
                    Using f = File.OpenWrite(Path.Combine(Data, Need(m) & "_log.ldf"))
                        f.Write(New Byte(CInt(f.Length) - 1) {})
                    End Using
                    Done(w, more)
                    Continue For
                End If
                m = Regex.Match(st, "^dbcc\s+shrinkdatabase\s*\(\s*" & Bracketed & "\s*,\s*(\d+)\s*\)$", RegexOptions.IgnoreCase)
                If m.Success Then
                    Dim db = Need(m)
                    Shrink(Path.Combine(Data, db & ".mdf"), CInt(m.Groups(2).Value))
                    Shrink(Path.Combine(Data, db & "_log.ldf"), CInt(m.Groups(2).Value))
                    Done(w, more)
                    Continue For
                End If
                Throw New Exception($"Incorrect syntax near '{st}'.") With {.HResult = 102}
            Catch e As Exception When e.HResult = 102 OrElse e.HResult = 911
                ErrorToken(w, e.HResult, e.Message, 16)
                Exit For
            End Try
        Next
        Return w.ToArray()
    End Function

    ' The database named by the bracketed name of m, which must have its file in the data folder.
    Function Need(m As Match) As String
        Dim db = m.Groups(1).Value.Replace("]]", "]")
        If Not File.Exists(Path.Combine(Data, db & ".mdf")) Then
            Throw New Exception($"Database '{db}' does not exist. Make sure that the name is entered correctly.") With {.HResult = 911}
        End If
        Return db
    End Function

    ' The file gives its trailing free space (zeros) back, keeping target percent of its new size free.
    Sub Shrink(file As String, target As Integer)
        If Not IO.File.Exists(file) Then Return
        Dim b = IO.File.ReadAllBytes(file), used = b.Length
        Do While used > 0 AndAlso b(used - 1) = 0
            used -= 1
        Loop
        Using f = IO.File.OpenWrite(file)
            f.SetLength(Math.Min(b.Length, used * 100L \ Math.Max(1, 100 - target)))
        End Using
    End Sub

    Function U16(m As Byte(), at As Integer) As Integer
        Return BitConverter.ToUInt16(m, at)
    End Function

    ' A token whose fields follow its type byte; ENVCHANGE, ERROR and LOGINACK carry their length first.
    Sub Token(w As Stream, type As Byte, ParamArray fields As Byte()())
        w.WriteByte(type)
        If type = &HE3 OrElse type = &HAA OrElse type = &HAD Then w.Write(BitConverter.GetBytes(CShort(fields.Sum(Function(f) f.Length))))
        For Each f In fields
            w.Write(f)
        Next
    End Sub

    Sub Database(w As Stream, db As String)
        Token(w, &HE3, {1, CByte(db.Length)}, Encoding.Unicode.GetBytes(db), {0})
    End Sub

    ' An ERROR token, and the DONE that ends the request with DONE_ERROR.
    Sub ErrorToken(w As Stream, number As Integer, text As String, severity As Byte)
        Token(w, &HAA, BitConverter.GetBytes(number), {1, severity}, BitConverter.GetBytes(CShort(text.Length)), Encoding.Unicode.GetBytes(text), {0, 0, 1, 0, 0, 0})
        Done(w, 2)
    End Sub

    Sub Done(w As Stream, status As Integer, Optional command As Integer = 0, Optional rows As Long = 0)
        Token(w, &HFD, BitConverter.GetBytes(CShort(status)), BitConverter.GetBytes(CShort(command)), BitConverter.GetBytes(rows))
    End Sub
End Module
