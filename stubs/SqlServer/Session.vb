' Stands in for SQL Server: a test stand-in that speaks TDS and hands SQL to SQLite.
' This part reads one client's TDS packets (PRELOGIN, LOGIN7, SQL batch, RPC) and writes the reply tokens.
Partial Public Class Session
    Shared ReadOnly CreateLock As New Object
    Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private ReadOnly net As NetworkStream, args As String()
    Private ReadOnly o As New MemoryStream
    Private db As SqliteConnection, dbName As String, packetSize As Integer = 4096
    Private lastDone As Integer, fmtOnly As Boolean, browse As Boolean

    Sub New(n As NetworkStream, a As String())
        net = n : args = a
    End Sub

    Sub Serve()
        Try
            Do
                Dim type As Byte, reset As Boolean, m As New MemoryStream, h(7) As Byte
                Do
                    net.ReadExactly(h, 0, 8)
                    type = h(0) : reset = reset Or (h(1) And 8) <> 0
                    Dim body(h(2) * 256 + h(3) - 9) As Byte
                    net.ReadExactly(body, 0, body.Length) : m.Write(body, 0, body.Length)
                Loop Until (h(1) And 1) <> 0
                If reset Then fmtOnly = False : browse = False
                Dim msg = m.ToArray(), hdr = BitConverter.ToInt32(msg, 0)
                o.SetLength(0) : lastDone = -1
                Select Case type
                    Case &H12 : Put(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF, 12, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case &H10 : If Not Login(msg) Then Send() : Exit Do
                    Case 1 : Run(Encoding.Unicode.GetString(msg, hdr, msg.Length - hdr), Nothing, False)
                    Case 3 : Rpc(msg)
                End Select
                Send()
            Loop
        Catch ex As EndOfStreamException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            net.Dispose()
            db?.Dispose()
        End Try
    End Sub

    Private Sub Send()
        Dim b = o.ToArray(), p = 0, id = 1
        Do While p < b.Length
            Dim n = Math.Min(packetSize - 8, b.Length - p)
            net.Write(New Byte() {4, If(p + n = b.Length, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0}, 0, 8)
            net.Write(b, p, n) : p += n : id += 1
        Loop
    End Sub

    Private Function Login(m As Byte()) As Boolean
        Dim f = Function(i As Integer) Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, i), 2 * BitConverter.ToUInt16(m, i + 2))
        Dim pw = m.Skip(BitConverter.ToUInt16(m, 44)).Take(2 * BitConverter.ToUInt16(m, 46)).Select(Function(b) CByte(((b Xor &HA5) >> 4) Or (((b Xor &HA5) << 4) And 255))).ToArray()
        ' Only the one user name and password given on the command line are accepted, unlike SQL
        ' Server's logins.
        If f(40) <> args(2) OrElse Encoding.Unicode.GetString(pw) <> args(3) Then
            SendError(18456, 14, $"Login failed for user '{f(40)}'.") : Done(&HFD, 2, 0, 0)
            Return False
        End If
        ' A database that does not exist is created as a new SQLite file on first login, and
        ' seeded from a script of the same name beside the program if one exists; SQL Server
        ' instead refuses a login to a missing database.
        dbName = If(f(68) = "", "master", f(68))
        Dim dbFile = Path.Combine(args(1), dbName & ".db"), script = Path.Combine(AppContext.BaseDirectory, dbName & ".sql")
        SyncLock CreateLock
            Dim isNew = Not File.Exists(dbFile)
            db = New SqliteConnection("Data Source=" & dbFile)
            db.Open()
            If isNew AndAlso File.Exists(script) Then
                Using c = db.CreateCommand()
                    c.CommandText = File.ReadAllText(script) : c.ExecuteNonQuery()
                End Using
            End If
        End SyncLock
        packetSize = BitConverter.ToInt32(m, 8)
        Tok(&HE3, Cat(CByte(1), BV(dbName), BV("master")))
        Tok(&HE3, Cat(CByte(7), CByte(5), Collation, CByte(0)))
        Tok(&HE3, Cat(CByte(4), BV(CStr(packetSize)), BV("4096")))
        Tok(&HAD, Cat(CByte(1), New Byte() {&H74, 0, 0, 4}, BV("stand-in"), New Byte() {12, 0, 7, &HD0}))
        Done(&HFD, 0, 0, 0)
        Return True
    End Function

    ' sp_executesql: statement, declarations, then @p1..@pN as INTN, NVARCHAR or IMAGE.
    Private Sub Rpc(m As Byte())
        Dim u = Function(i As Integer) CInt(BitConverter.ToUInt16(m, i))
        Dim p = BitConverter.ToInt32(m, 0), prm As New List(Of KeyValuePair(Of String, Object))
        ' The procedure's name or id is skipped unread, so any RPC is run as sp_executesql, unlike
        ' SQL Server, which runs the procedure named.
        p += If(u(p) = &HFFFF, 4, 2 + 2 * u(p)) + 2
        Do While p < m.Length
            Dim name = Encoding.Unicode.GetString(m, p + 1, 2 * m(p)), v As Object = DBNull.Value, n As Integer
            p += 2 + 2 * m(p)
            Select Case m(p)
                Case &H26
                    n = m(p + 2) : p += 3
                    If n > 0 Then v = If(n = 1, CLng(m(p)), If(n = 2, BitConverter.ToInt16(m, p), If(n = 4, BitConverter.ToInt32(m, p), BitConverter.ToInt64(m, p))))
                Case &HE7
                    n = u(p + 8) : p += 10
                    If n = &HFFFF Then n = 0 Else v = Encoding.Unicode.GetString(m, p, n)
                Case &H22
                    n = BitConverter.ToInt32(m, p + 5) : p += 9
                    If n < 0 Then n = 0 Else v = m.Skip(p).Take(n).ToArray()
                Case Else
                    Throw New NotSupportedException("parameter type " & m(p))
            End Select
            p += n
            prm.Add(New KeyValuePair(Of String, Object)(name, v))
        Loop
        Run(prm(0).Value, prm.Skip(2), True)
    End Sub

    Private Sub Put(ParamArray a() As Object)
        Dim b = Cat(a)
        o.Write(b, 0, b.Length)
    End Sub

    ' Little-endian bytes of numbers, UTF-16 of strings, byte arrays as they are.
    Private Shared Function Cat(ParamArray a() As Object) As Byte()
        Dim m As New MemoryStream
        For Each x In a
            Dim b As Byte() = If(TypeOf x Is Byte(), x, If(TypeOf x Is String, Encoding.Unicode.GetBytes(CStr(x)), If(TypeOf x Is Byte, New Byte() {x}, BitConverter.GetBytes(x))))
            m.Write(b, 0, b.Length)
        Next
        Return m.ToArray()
    End Function

    Private Shared Function BV(s As String) As Byte()
        Return Cat(CByte(s.Length), s)
    End Function

    Private Sub Tok(t As Byte, body As Byte())
        Put(t, CUShort(body.Length), body)
    End Sub

    Private Sub SendError(num As Integer, cls As Byte, msg As String)
        Tok(&HAA, Cat(num, CByte(1), cls, CUShort(msg.Length), msg, BV("stand-in"), CByte(0), 1))
    End Sub

    Private Sub Done(tok As Byte, status As Integer, cmd As Integer, count As Long)
        lastDone = CInt(o.Position)
        Put(tok, CUShort(status), CUShort(cmd), count)
    End Sub
End Class
