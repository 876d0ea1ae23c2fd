' Stands in for SQL Server: a test stand-in that speaks TDS and hands SQL to SQLite.
' This part rewrites the few T-SQL forms SQLite lacks, runs each statement and sends its results.
Partial Public Class Session
    Private Class Col
        Public Name, Table, Base, Kind As String, Size As Integer, Key, Null As Boolean
    End Class

    ' Fixed type code, nullable type code, length.
    Shared ReadOnly Fixed As New Dictionary(Of String, Byte()) From {
        {"smallint", New Byte() {&H34, &H26, 2}}, {"int", New Byte() {&H38, &H26, 4}}, {"bigint", New Byte() {&H7F, &H26, 8}},
        {"bit", New Byte() {&H32, &H68, 1}}, {"float", New Byte() {&H3E, &H6D, 8}}, {"datetime", New Byte() {&H3D, &H6F, 8}}}
    Const I As RegexOptions = RegexOptions.IgnoreCase

    Private Sub Run(sql As String, prm As IEnumerable(Of KeyValuePair(Of String, Object)), rpc As Boolean)
        Dim fail = False
        For Each s In Regex.Split(sql, "(?<=^(?:[^']*'[^']*')*[^']*);|(?=\bSET\s+\w+\s+O(?:N|FF)\b)", I)
            Dim so = Regex.Match(s, "^\s*SET\s+(\w+)\s+(ON|OFF)\s*$", I), mark = o.Length
            If so.Success Then
                ' Only FMTONLY and NO_BROWSETABLE change anything; every other SET option is
                ' accepted and ignored, where SQL Server would apply it.
                If so.Groups(1).Value.ToUpper = "FMTONLY" Then fmtOnly = so.Groups(2).Value.ToUpper = "ON"
                If so.Groups(1).Value.ToUpper = "NO_BROWSETABLE" Then browse = so.Groups(2).Value.ToUpper = "ON"
            ElseIf s.Trim <> "" Then
                Try
                    Statement(Rewrite(s.Trim), prm, If(rpc, &HFF, &HFD))
                Catch ex As Exception
                    o.SetLength(mark)
                    SendError(50000, 16, ex.Message) : fail = True
                    If Not rpc Then Done(&HFD, 3, 0, 0)
                    Exit For
                End Try
            End If
        Next
        If rpc Then
            If Not fail Then Put(CByte(&H79), 0)
            Done(&HFE, If(fail, 2, 0), 0, 0)
        ElseIf lastDone < 0 Then
            Done(&HFD, 0, 0, 0)
        Else
            o.GetBuffer()(lastDone + 1) = o.GetBuffer()(lastDone + 1) And &HFE
        End If
    End Sub

    Private Function Rewrite(s As String) As String
        s = Regex.Replace(s, "CONVERT\s*\(\s*DATETIME\s*,\s*'([^']*)'\s*,\s*102\s*\)", Function(m) Date.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture).ToString("\'yyyy-MM-dd HH:mm:ss\'"), I)
        Dim create = Regex.IsMatch(s, "^CREATE\s+TABLE\b", I), p = Regex.Split(s, "('[^']*')")
        For k = 0 To p.Length - 1 Step 2
            ' Strips dbo qualifiers, clustering, WITH options and ON [PRIMARY] outside string
            ' literals, so these clauses have no effect here as they would on SQL Server.
            p(k) = Regex.Replace(p(k), "(\[dbo\]|\bdbo)\.|(?<!\w)N$|\b(NON)?CLUSTERED\b|\bWITH\s*\([^)]*\)|\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]", "", I)
            ' INFORMATION_SCHEMA.TABLES is imitated from SQLite's table list, so it lists no
            ' views, unlike SQL Server's view, which also lists views.
            p(k) = Regex.Replace(p(k), "\bINFORMATION_SCHEMA\.TABLES\b", $"(SELECT '{dbName}' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name COLLATE NOCASE AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table')", I)
            If create Then
                p(k) = Regex.Replace(p(k), "(?<=\]\s*)\[(\w+)\]", "$1")
                p(k) = Regex.Replace(p(k), "(?<![\[\w])n?(var)?char\b(\s*\(\s*\d+\s*\))?|(?<![\[\w])n?text\b", "$0 COLLATE NOCASE", I)
            End If
        Next
        Return String.Concat(p)
    End Function

    Private Sub Statement(s As String, prm As IEnumerable(Of KeyValuePair(Of String, Object)), dt As Byte)
        Using c = db.CreateCommand()
            c.CommandText = s
            If prm IsNot Nothing Then
                For Each kv In prm
                    c.Parameters.AddWithValue(kv.Key, kv.Value)
                Next
            End If
            Using r = c.ExecuteReader()
                If r.FieldCount = 0 Then
                    Dim k = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, Regex.Match(s, "^\w+").Value.ToUpper)
                    If k < 0 Then Done(dt, 1, 0, 0) Else Done(dt, &H11, &HC3 + k, r.RecordsAffected)
                    Return
                End If
                Dim sch = r.GetSchemaTable(), rows As New List(Of Object()), cols As New List(Of Col)
                Do While Not fmtOnly AndAlso r.Read()
                    Dim a(r.FieldCount - 1) As Object
                    r.GetValues(a) : rows.Add(a)
                Loop
                For n = 0 To r.FieldCount - 1
                    Dim d = sch.Rows(n), j = n, col As New Col With {.Name = r.GetName(n), .Table = "" & d("BaseTableName"), .Base = "" & d("BaseColumnName"),
                        .Key = d("IsKey").Equals(True), .Null = Not d("AllowDBNull").Equals(False)}
                    Dim decl = "", v = rows.Select(Function(x) x(j)).FirstOrDefault(Function(x) x IsNot DBNull.Value)
                    If col.Table <> "" Then
                        Using q = db.CreateCommand()
                            q.CommandText = "SELECT type FROM pragma_table_info(@t) WHERE name = @c"
                            q.Parameters.AddWithValue("@t", col.Table) : q.Parameters.AddWithValue("@c", col.Base)
                            decl = ("" & q.ExecuteScalar()).ToLower
                        End Using
                    Else
                        col.Null = True
                        ' Computed columns take their type from the first non-null value, and a
                        ' column with no non-null value is sent as int, where SQL Server derives
                        ' the type from the expression.
                        decl = If(TypeOf v Is String, "nvarchar", If(TypeOf v Is Double, "float", If(TypeOf v Is Byte(), "image", "int")))
                    End If
                    col.Size = CInt("0" & Regex.Match(decl, "\((\d+)").Groups(1).Value)
                    col.Kind = Regex.Match(decl, "^\w*").Value
                    If col.Kind = "integer" Then col.Kind = "int"
                    ' Any declared type outside the fixed list, such as decimal or varchar, is
                    ' sent as nvarchar, where SQL Server sends the column's own type.
                    If col.Kind <> "image" AndAlso Not Fixed.ContainsKey(col.Kind) Then col.Kind = "nvarchar"
                    cols.Add(col)
                Next
                Put(CByte(&H81), CUShort(cols.Count))
                For Each col In cols
                    Put(0, CUShort(If(col.Null, 9, 8)))
                    If col.Kind = "nvarchar" Then
                        Put(CByte(&HE7), CUShort(2 * If(col.Size < 1 OrElse col.Size > 4000, 4000, col.Size)), Collation)
                    ElseIf col.Kind = "image" Then
                        Put(CByte(&H22), Integer.MaxValue, CByte(1), CUShort(col.Table.Length), col.Table)
                    Else
                        Dim f = Fixed(col.Kind)
                        Put(If(col.Null, New Byte() {f(1), f(2)}, New Byte() {f(0)}))
                    End If
                    Put(BV(col.Name))
                Next
                If browse Then
                    Dim tabs = cols.Select(Function(x) x.Table).Where(Function(t) t <> "").Distinct().ToList(), ci As New MemoryStream
                    Tok(&HA4, Cat(tabs.Select(Function(t) Cat(CByte(1), CUShort(t.Length), t)).Cast(Of Object).ToArray()))
                    For n = 0 To cols.Count - 1
                        Dim x = cols(n), renamed = x.Table <> "" AndAlso x.Base <> x.Name
                        Dim b = Cat(CByte(n + 1), CByte(tabs.IndexOf(x.Table) + 1), CByte(If(x.Table = "", 4, 0) Or If(x.Key, 8, 0) Or If(renamed, &H20, 0)), If(renamed, BV(x.Base), New Byte() {}))
                        ci.Write(b, 0, b.Length)
                    Next
                    Tok(&HA5, ci.ToArray())
                End If
                For Each a In rows
                    Put(CByte(&HD1))
                    For n = 0 To cols.Count - 1
                        Put(Value(cols(n), a(n)))
                    Next
                Next
                Done(dt, &H11, &HC1, rows.Count)
            End Using
        End Using
    End Sub

    Private Shared Function Value(c As Col, v As Object) As Byte()
        Dim isNull = v Is DBNull.Value, b As Byte() = {}
        Select Case c.Kind
            Case "nvarchar" : Return If(isNull, Cat(CUShort(&HFFFF)), Cat(CUShort(2 * CStr(v).Length), CStr(v)))
            Case "image" : Return If(isNull, New Byte() {0}, Cat(CByte(16), New Byte(23) {}, CType(v, Byte()).Length, v))
        End Select
        If Not isNull Then
            Select Case c.Kind
                Case "smallint" : b = BitConverter.GetBytes(CShort(v))
                Case "int" : b = BitConverter.GetBytes(CInt(v))
                Case "bigint" : b = BitConverter.GetBytes(CLng(v))
                Case "bit" : b = {If(CBool(v), 1, 0)}
                Case "float" : b = BitConverter.GetBytes(CDbl(v))
                Case "datetime"
                    Dim d As Date = If(TypeOf v Is String, Date.Parse(v, CultureInfo.InvariantCulture), v)
                    b = Cat((d.Date - New Date(1900, 1, 1)).Days, CUInt(d.TimeOfDay.TotalMilliseconds * 0.3))
            End Select
        End If
        Return If(c.Null, Cat(CByte(b.Length), b), b)
    End Function
End Class
