' Stand-in for Microsoft SQL Server for this project's tests and runs: runs the T-SQL of one client
' connection on its own PostgreSQL connection and writes the answers as TDS tokens.
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Npgsql
Imports NpgsqlTypes

Friend Class Session
  Public Shared PgConnStr As String = "Host=127.0.0.1;Port=5432;Username=postgres;Password=postgres"
  Public Shared DefaultDb As String = "postgres"
  Public Shared Log As Boolean
  Shared NextTran As Long
  Shared ReadOnly AllNames As New Dictionary(Of String, Dictionary(Of String, String))

  Public Out As New TdsBuf, Db As String, Pg As NpgsqlConnection
  Public InProc As Boolean, Attention As Boolean, LastError As String
  ReadOnly Spid As Integer
  Dim LoginDb As String, Names As Dictionary(Of String, String), Cmd As NpgsqlCommand, Used As New List(Of Param)
  Dim Vars As New Dictionary(Of String, Param)(StringComparer.OrdinalIgnoreCase), Saves As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
  Dim Identity As Object = DBNull.Value, RowCount As Long, TranCount As Integer, TranId As Long
  Dim NoCount As Boolean, FmtOnly As Boolean, Brk As Integer       ' Brk: 1 BREAK, 2 CONTINUE, 3 RETURN

  Sub New(spid As Integer)
    Me.Spid = spid
  End Sub

  Sub Open(database As String)
    Dim b As New NpgsqlConnectionStringBuilder(PgConnStr) With {.Database = database, .SearchPath = "dbo,public", .CommandTimeout = 0}
    If TimeZoneInfo.Local.Id.Contains("/") Then b.Timezone = TimeZoneInfo.Local.Id     ' GETDATE() gives this machine's local time
    Dim c As New NpgsqlConnection(b.ConnectionString)
    c.Open()
    If Pg IsNot Nothing Then Pg.Dispose()
    Pg = c : Db = database
    If LoginDb Is Nothing Then LoginDb = database
    SyncLock AllNames
      If Not AllNames.TryGetValue(database, Names) Then
        Names = New Dictionary(Of String, String)
        If Convert.ToBoolean(Scalar("select to_regclass('public.tds_names') is not null")) Then
          Using q As New NpgsqlCommand("select name, spelling from public.tds_names", Pg), rd = q.ExecuteReader()
            While rd.Read() : Names(rd.GetString(0)) = rd.GetString(1) : End While
          End Using
        End If
        AllNames(database) = Names
      End If
    End SyncLock
  End Sub

  Sub Reset(keepTran As Boolean)
    If TranCount > 0 AndAlso Not keepTran Then ExecPg("ROLLBACK") : TranCount = 0
    Vars.Clear() : NoCount = False : FmtOnly = False : Identity = DBNull.Value
    If Db <> LoginDb AndAlso TranCount = 0 Then Open(LoginDb)
  End Sub

  Sub Close()
    Try
      If Pg IsNot Nothing Then Pg.Dispose()
    Catch
    End Try
  End Sub

  Sub Cancel()
    Dim c = Cmd
    Try
      If c IsNot Nothing Then c.Cancel()
    Catch
    End Try
  End Sub

  ' Runs a T-SQL batch; params are the sp_executesql parameters. Returns False after an error.
  Function Batch(sql As String, params As List(Of Param), Optional finalDone As Boolean = True) As Boolean
    Dim ok = True
    Vars.Clear()
    If params IsNot Nothing Then
      For Each p In params : Vars(p.Name) = p : Next
    End If
    Try
      If Log Then Console.Error.WriteLine("T-SQL> " & sql)
      For Each s In TSql.Parse(TSql.Tokenize(sql))
        Exec(s)
        If Brk = 3 Then Exit For
      Next
    Catch ex As Exception
      ' Any error ends the whole batch here, whereas SQL Server ends only the failing statement
      ' for many errors and goes on with the next one.
      ok = False : Fail(ex)
    End Try
    Brk = 0
    If finalDone Then Out.Done(TdsBuf.DoneTok, If(ok, 0, 2), 0, 0)
    Return ok
  End Function

  Sub Fail(ex As Exception)
    Dim num = 50000, cls As Byte = 16, msg = ex.Message
    If TypeOf ex Is TdsError Then
      num = CType(ex, TdsError).Number : cls = CType(ex, TdsError).Cls
    ElseIf TypeOf ex Is PostgresException Then
      Dim pe = CType(ex, PostgresException)
      msg = pe.MessageText & If(String.IsNullOrEmpty(pe.Detail), "", " " & pe.Detail)
      Dim map = New Dictionary(Of String, Integer) From {{"42P01", 208}, {"42703", 207}, {"42883", 4121}, {"23505", 2627}, {"23502", 515},
        {"23503", 547}, {"22012", 8134}, {"42601", 102}, {"42P07", 2714}, {"42723", 2714}, {"42710", 2714}, {"22P02", 245},
        {"22007", 241}, {"22008", 242}, {"22003", 8115}, {"57014", 3617}, {"40P01", 1205}, {"3D000", 911}, {"42702", 209}}
      ' PostgreSQL states missing from this map are all reported as 50000, where SQL Server would
      ' give each error its own number.
      If Not map.TryGetValue(pe.SqlState, num) Then num = 50000
    ElseIf Not TypeOf ex Is NpgsqlException Then
      msg = "Statement not understood by the SQL Server stand-in: " & ex.Message
    End If
    LastError = msg
    If Log Then Console.Error.WriteLine("ERROR " & num & ": " & msg)
    Out.Message(True, num, cls, msg)
  End Sub

  Sub Done(curCmd As Integer, Optional count As Long = -1)
    Dim st = 1 Or If(count >= 0 AndAlso Not NoCount, &H10, 0)
    Out.Done(If(InProc, TdsBuf.InProcTok, TdsBuf.DoneTok), st, curCmd, Math.Max(count, 0))
  End Sub

  ' -- statements
  Sub Exec(s As Stmt)
    Select Case s.Kind
      Case "BLOCK"
        For Each k In s.Kids
          Exec(k)
          If Brk <> 0 Then Exit For
        Next
      Case "IF"
        If Truth(s.Cond) Then
          Exec(s.Kids(0))
        ElseIf s.Kids.Count > 1 Then
          Exec(s.Kids(1))
        End If
      Case "WHILE"
        Dim n = 0
        While Truth(s.Cond)
          Exec(s.Kids(0))
          If Brk = 2 Then Brk = 0
          If Brk = 1 Then Brk = 0 : Exit While
          If Brk = 3 Then Exit While
          n += 1
          ' SQL Server sets no limit on WHILE passes; this cap stops the loop with an error
          ' instead.
          If n > 1000000 Then Throw New TdsError(50000, "WHILE loop stopped after 1000000 passes.")
        End While
      Case "BREAK" : Brk = 1
      Case "CONTINUE" : Brk = 2
      Case "RETURN" : Brk = 3
      Case "DECLARE"
        For Each d In TSql.Decls(s.Toks)
          Vars(d.Item1) = New Param With {.Name = d.Item1, .PgType = d.Item2}
          If d.Item3 IsNot Nothing Then Vars(d.Item1).Value = Eval(d.Item3, d.Item2)
        Next
      Case "SET"
        Dim name = s.Toks(1).T, op = s.Toks(2).T, e = TSql.Part(s.Toks, 3, s.Toks.Count), p As Param = Nothing
        If Not Vars.TryGetValue(name, p) Then Throw New TdsError(137, "Must declare the scalar variable """ & name & """.")
        If op <> "=" Then
          e.Insert(0, New Tok(TK.Op, "(")) : e.Add(New Tok(TK.Op, ")"))
          e.InsertRange(0, {s.Toks(1), New Tok(TK.Op, op.Substring(0, 1))})
        End If
        p.Value = Eval(e, p.PgType)
      Case "SETOPT"
        Dim opt = s.Toks(1).U, isOn = s.Toks(s.Toks.Count - 1).W("ON")
        If opt = "NOCOUNT" Then NoCount = isOn
        If opt = "FMTONLY" Then FmtOnly = isOn
        ' Every other SET option is accepted and ignored here, while SQL Server applies it, for
        ' example XACT_ABORT or ANSI_NULLS.
        Done(0)
      Case "TRAN"
        Select Case s.Name
          Case "BEGIN" : BeginTran()
          Case "COMMIT" : CommitTran(False)
          Case "ROLLBACK" : RollbackTran(s.Names(0))
          Case "SAVE" : SaveTran(s.Names(0))
        End Select
        Done(0)
      Case "USE"
        If s.Name <> Db Then
          ' SQL Server allows USE inside an open transaction; this stub refuses it, since Open
          ' switches to a new PostgreSQL connection for the other database.
          If TranCount > 0 Then Throw New TdsError(3902, "USE is not allowed inside an open transaction here.")
          Dim old = Db
          Try
            Open(s.Name)
          Catch ex As Exception
            Throw New TdsError(911, "Database '" & s.Name & "' does not exist. Make sure that the name is entered correctly.")
          End Try
          Out.EnvChange(1, Db, old)
        End If
        Done(0)
      Case "PRINT"
        Out.Message(False, 0, 0, Convert.ToString(Eval(TSql.Part(s.Toks, 1, s.Toks.Count), "text")))
      Case "FUNC"
        Dim fc As New FuncCompiler(AddressOf Describe)
        For Each ddl In fc.Compile(s.Toks)
          Run(ddl, Nothing, Nothing)
        Next
        SaveNames(fc.Spellings)
      Case "SQL"
        Statement(s.Toks)
      Case Else
        ' Cursor statements outside a function end up here and fail, whereas SQL Server runs
        ' cursors in any batch.
        Throw New TdsError(16916, s.Kind & " is supported only inside functions by this stand-in.")
    End Select
  End Sub

  Function NewTr() As TSql
    Used = New List(Of Param)
    Return New TSql(AddressOf VarRef)
  End Function

  Function VarRef(name As String) As String
    Dim p As Param = Nothing
    Select Case name.ToUpperInvariant()
      Case "@@IDENTITY" : p = New Param With {.Value = Identity, .PgType = "numeric"}
      Case "@@ROWCOUNT" : p = New Param With {.Value = CInt(RowCount), .PgType = "integer"}
      Case "@@TRANCOUNT" : p = New Param With {.Value = TranCount, .PgType = "integer"}
      Case "@@SPID" : p = New Param With {.Value = Spid, .PgType = "integer"}
      ' Both always read 0 here, while SQL Server gives the number of the last error and the
      ' result of the last FETCH.
      Case "@@ERROR", "@@FETCH_STATUS" : p = New Param With {.Value = 0, .PgType = "integer"}
      ' A fixed text, not the version string or server name that SQL Server returns.
      Case "@@VERSION", "@@SERVERNAME" : p = New Param With {.Value = "SQLSTUB (SQL Server stand-in on PostgreSQL)", .PgType = "text"}
      Case Else
        If Not Vars.TryGetValue(name, p) Then Throw New TdsError(137, "Must declare the scalar variable """ & name & """.")
    End Select
    If p.PgType = "text" AndAlso (p.Value Is Nothing OrElse TypeOf p.Value Is DBNull) Then Return "NULL"
    Used.Add(p)
    ' a string parameter goes untyped, so PostgreSQL converts it where it is used, as SQL Server would
    Return If(p.PgType = "text", "@tds_p" & Used.Count, "CAST(@tds_p" & Used.Count & " AS " & p.PgType & ")")
  End Function

  Shared Function PgTypeOf(c As ColT) As String
    Select Case c.Ty
      Case &H26 : Return If(c.Len <= 2, "smallint", If(c.Len = 4, "integer", "bigint"))
      Case &H68 : Return "integer"
      Case &H6D : Return If(c.Len = 4, "real", "double precision")
      Case &H6A, &H6C, &H6E : Return "numeric"
      Case &H6F, &H2A : Return "timestamp"
      Case &H28 : Return "date"
      Case &H29 : Return "time"
      Case &H24 : Return "uuid"
      Case &HA5, &HAD, &H22 : Return "bytea"
      Case Else : Return "text"
    End Select
  End Function

  Shared ReadOnly DbTypes As New Dictionary(Of String, NpgsqlDbType) From {
    {"integer", NpgsqlDbType.Integer}, {"bigint", NpgsqlDbType.Bigint}, {"smallint", NpgsqlDbType.Smallint}, {"boolean", NpgsqlDbType.Boolean},
    {"numeric", NpgsqlDbType.Numeric}, {"real", NpgsqlDbType.Real}, {"double precision", NpgsqlDbType.Double}, {"timestamp", NpgsqlDbType.Timestamp},
    {"date", NpgsqlDbType.Date}, {"time", NpgsqlDbType.Time}, {"uuid", NpgsqlDbType.Uuid}, {"bytea", NpgsqlDbType.Bytea}}
  Shared ReadOnly NetTypes As New Dictionary(Of NpgsqlDbType, Type) From {
    {NpgsqlDbType.Integer, GetType(Integer)}, {NpgsqlDbType.Bigint, GetType(Long)}, {NpgsqlDbType.Smallint, GetType(Short)}, {NpgsqlDbType.Boolean, GetType(Boolean)},
    {NpgsqlDbType.Numeric, GetType(Decimal)}, {NpgsqlDbType.Real, GetType(Single)}, {NpgsqlDbType.Double, GetType(Double)}, {NpgsqlDbType.Text, GetType(String)}}

  Shared Function MakeParam(name As String, p As Param) As NpgsqlParameter
    Dim ty = NpgsqlDbType.Text, v = If(p.Value, DBNull.Value), nt As Type = Nothing
    If Not DbTypes.TryGetValue(Regex.Replace(p.PgType, "\(.*", ""), ty) Then ty = NpgsqlDbType.Text
    If Not TypeOf v Is DBNull AndAlso NetTypes.TryGetValue(ty, nt) Then v = Convert.ChangeType(v, nt, Globalization.CultureInfo.InvariantCulture)
    Return New NpgsqlParameter(name, If(p.PgType = "text", NpgsqlDbType.Unknown, ty)) With {.Value = v}
  End Function

  Function VarValue(name As String) As Object
    Dim p As Param = Nothing
    Return If(Vars.TryGetValue(name, p), p.Value, DBNull.Value)
  End Function

  Function Eval(e As List(Of Tok), pgType As String) As Object
    Dim t As New List(Of Tok) From {New Tok(TK.Word, "SELECT"), New Tok(TK.Raw, "CAST(")}
    t.AddRange(e) : t.Add(New Tok(TK.Raw, " AS " & pgType & ")"))
    Dim tr = NewTr()
    Return WithCmd(tr.Sql(t), Function(c) c.ExecuteScalar())
  End Function

  Function Truth(cond As List(Of Tok)) As Boolean
    Dim t As New List(Of Tok) From {New Tok(TK.Raw, "CASE WHEN")}
    t.AddRange(cond) : t.Add(New Tok(TK.Raw, "THEN 1 ELSE 0 END"))
    Return Convert.ToInt32(Eval(t, "integer")) = 1
  End Function

  Sub Statement(toks As List(Of Tok))
    If toks(0).W("EXEC", "EXECUTE") Then     ' EXEC ('dynamic sql') and EXEC sp_executesql N'...'; no stored procedures here
      Dim k = 1 + If(toks(1).W("sp_executesql"), 1, 0), e = If(toks(k).O("("), TSql.Part(toks, k + 1, TSql.Match(toks, k)), TSql.Part(toks, k, k + 1))
      ' Stored procedures cannot be run here at all, unlike SQL Server.
      If k = 1 AndAlso Not toks(1).O("(") Then Throw New TdsError(2812, "Could not find stored procedure '" & toks(1).T & "'.")
      ' The dynamic text runs in this session's variable scope, so it sees the caller's variables,
      ' whereas in SQL Server it cannot. Parameters given to sp_executesql after the statement
      ' text are ignored.
      For Each s In TSql.Parse(TSql.Tokenize(Convert.ToString(Eval(e, "text")))) : Exec(s) : Next
      Return
    End If
    If toks(0).W("SELECT") AndAlso toks.Count > 2 AndAlso toks(1).K = TK.Var AndAlso toks(2).K = TK.Op AndAlso toks(2).T.EndsWith("=") Then
      SelectAssign(toks) : Return
    End If
    Dim tr = NewTr(), sql = tr.Sql(toks), idCol As String = Nothing
    If FmtOnly AndAlso tr.Verb <> "SELECT" Then Done(0) : Return
    If tr.Verb = "INSERT" AndAlso tr.InsertTable <> "" AndAlso Not sql.Contains(" RETURNING ") Then
      idCol = Convert.ToString(Scalar("select a.attname::text from pg_attribute a where a.attrelid = to_regclass(@t) and a.attnum > 0 and a.attidentity <> '' and not a.attisdropped", tr.InsertTable))
      If idCol = "" Then idCol = Nothing Else sql &= " RETURNING " & TSql.QuoteId(idCol)
    End If
    Run(sql, tr, idCol)
    If idCol IsNot Nothing AndAlso toks.Any(Function(x) (x.K = TK.Word OrElse x.K = TK.Ident) AndAlso x.T.Equals(idCol, StringComparison.OrdinalIgnoreCase)) Then
      Scalar("select tds_sync_identity(to_regclass(@t), @c)", tr.InsertTable, idCol)
    End If
    SaveNames(tr.Spellings)
  End Sub

  ' SELECT @a = expr, @b = expr FROM ... : the last row's values go to the variables.
  Sub SelectAssign(toks As List(Of Tok))
    Dim le = TSql.IndexAfterList(toks, 1), sel As New List(Of Tok) From {toks(0)}, targets As New List(Of Param)
    For Each r In TSql.SplitTop(toks, 1, le)
      Dim p As Param = Nothing, op = toks(r(0) + 1).T
      If Not Vars.TryGetValue(toks(r(0)).T, p) Then Throw New TdsError(137, "Must declare the scalar variable """ & toks(r(0)).T & """.")
      If sel.Count > 1 Then sel.Add(New Tok(TK.Op, ","))
      If op <> "=" Then sel.AddRange({toks(r(0)), New Tok(TK.Op, op.Substring(0, 1))})
      sel.Add(New Tok(TK.Raw, "CAST((")) : sel.AddRange(TSql.Part(toks, r(0) + 2, r(1))) : sel.Add(New Tok(TK.Raw, ") AS " & p.PgType & ")"))
      targets.Add(p)
    Next
    sel.AddRange(TSql.Part(toks, le, toks.Count))
    Dim tr = NewTr(), n = 0
    WithCmd(tr.Sql(sel), Function(c)
                Using rd = c.ExecuteReader()
                  While rd.Read()
                    n += 1
                    For k = 0 To targets.Count - 1 : targets(k).Value = rd.GetValue(k) : Next
                  End While
                End Using
                Return Nothing
              End Function)
    RowCount = n
    Done(&HC1, n)
  End Sub

  ' Runs one PostgreSQL statement and answers with its result set or row count.
  Sub Run(sql As String, tr As TSql, idCol As String)
    WithCmd(sql, Function(c)
            Using rd = c.ExecuteReader()
              If rd.FieldCount > 0 Then
                Dim names As New List(Of String), types As New List(Of ColT), rows As New List(Of Object())
                ReadAll(rd, If(tr Is Nothing, Nothing, tr.OutNames), names, types, rows)
                RowCount = rows.Count
                If idCol IsNot Nothing Then
                  If rows.Count > 0 Then Identity = rows(rows.Count - 1)(0)
                  Done(&HC3, rows.Count) : Return Nothing
                End If
                Out.ColMetadata(names, types)
                If Not FmtOnly Then
                  For Each row In rows
                    Out.B(&HD1)
                    For k = 0 To types.Count - 1 : Out.Value(types(k), row(k)) : Next
                  Next
                End If
                Done(&HC1, rows.Count)
              Else
                While rd.NextResult() : End While
                rd.Close()
                Dim st = c.Statements(0)
                RowCount = CLng(st.Rows)
                Select Case st.StatementType
                  Case StatementType.Insert : Done(&HC3, RowCount)
                  Case StatementType.Update : Done(&HC5, RowCount)
                  Case StatementType.Delete : Done(&HC4, RowCount)
                  Case StatementType.CreateTableAs, StatementType.Select : Done(&HC1, RowCount)
                  Case Else : RowCount = 0 : Done(0)
                End Select
              End If
            End Using
            Return Nothing
          End Function)
  End Sub

  ' Runs work on a command with the used variables as parameters; inside a transaction a failing
  ' statement is rolled back alone, as SQL Server does.
  Function WithCmd(sql As String, work As Func(Of NpgsqlCommand, Object)) As Object
    If Log Then Console.Error.WriteLine("PG> " & sql)
    Dim c As New NpgsqlCommand(sql, Pg)
    For k = 0 To Used.Count - 1 : c.Parameters.Add(MakeParam("tds_p" & (k + 1), Used(k))) : Next
    Dim sp = TranCount > 0
    If sp Then ExecPg("SAVEPOINT tds_sp")
    Cmd = c
    Try
      Dim r = work(c)
      If sp Then ExecPg("RELEASE SAVEPOINT tds_sp")
      Return r
    Catch ex As Exception
      If sp Then
        Try
          ExecPg("ROLLBACK TO SAVEPOINT tds_sp") : ExecPg("RELEASE SAVEPOINT tds_sp")
        Catch
        End Try
      End If
      Throw
    Finally
      Cmd = Nothing : c.Dispose()
    End Try
  End Function

  Sub ExecPg(sql As String)
    Using c As New NpgsqlCommand(sql, Pg)
      c.ExecuteNonQuery()
    End Using
  End Sub

  ' A query of the stand-in's own, values passed as parameters @t and @c.
  Function Scalar(sql As String, Optional t As String = Nothing, Optional col As String = Nothing) As Object
    Using c As New NpgsqlCommand(sql, Pg)
      If t IsNot Nothing Then c.Parameters.AddWithValue("t", t)
      If col IsNot Nothing Then c.Parameters.AddWithValue("c", col)
      Return c.ExecuteScalar()
    End Using
  End Function

  ' .NET type of a PostgreSQL column -> TDS type and length
  Shared ReadOnly ColTypes As New Dictionary(Of Type, Integer()) From {
    {GetType(Short), {&H26, 2}}, {GetType(Integer), {&H26, 4}}, {GetType(Long), {&H26, 8}}, {GetType(Byte), {&H26, 1}}, {GetType(Boolean), {&H68, 1}},
    {GetType(Single), {&H6D, 4}}, {GetType(Double), {&H6D, 8}}, {GetType(Guid), {&H24, 16}}}

  Sub ReadAll(rd As NpgsqlDataReader, outNames As List(Of String), names As List(Of String), types As List(Of ColT), rows As List(Of Object()))
    Dim n = rd.FieldCount
    While rd.Read()
      Dim v(n - 1) As Object
      rd.GetValues(v) : rows.Add(v)
    End While
    For i = 0 To n - 1
      names.Add(ColName(rd.GetName(i), i, n, outNames))
      Dim ft = rd.GetFieldType(i), dn = rd.GetDataTypeName(i), c As ColT = Nothing, fixedT As Integer() = Nothing
      Dim col = i, vals = rows.Select(Function(r) r(col)).Where(Function(x) Not TypeOf x Is DBNull)
      If ColTypes.TryGetValue(ft, fixedT) Then
        c = New ColT(CByte(fixedT(0)), fixedT(1))
      ElseIf ft Is GetType(Decimal) Then
        Dim m = Regex.Match(dn, "\((\d+),\s*(\d+)\)"), p = 38, s = 0
        If m.Success Then
          p = Math.Min(38, CInt(m.Groups(1).Value)) : s = Math.Min(p, CInt(m.Groups(2).Value))
        ElseIf vals.Any() Then
          s = Math.Min(28, vals.Max(Function(x) (Decimal.GetBits(CDec(x))(3) >> 16) And &HFF))
        End If
        c = New ColT(&H6A, If(p <= 9, 5, If(p <= 19, 9, If(p <= 28, 13, 17))), CByte(p), CByte(s))
      ElseIf ft Is GetType(DateTime) Then
        c = If(dn = "date", New ColT(&H28), If(vals.Any(Function(x) CDate(x).Year < 1753), New ColT(&H2A, 0, 0, 7), New ColT(&H6F, 8)))
      ElseIf ft Is GetType(TimeSpan) AndAlso dn.StartsWith("time") Then
        c = New ColT(&H29, 0, 0, 7)
      ElseIf ft Is GetType(Byte()) Then
        c = New ColT(&HA5, If(vals.Any(Function(x) CType(x, Byte()).Length > 8000), &HFFFF, 8000))
      Else
        c = New ColT(&HE7, If(vals.Any(Function(x) Convert.ToString(x).Length > 4000), &HFFFF, 8000))
      End If
      types.Add(c)
    Next
  End Sub

  ' The spelling a result column gets: the query's own (alias or column as written), else the
  ' spelling from the table or function definition, else PostgreSQL's.
  Function ColName(pgName As String, i As Integer, n As Integer, outNames As List(Of String)) As String
    If outNames IsNot Nothing Then
      Dim star = outNames.IndexOf(Nothing)
      If star < 0 AndAlso outNames.Count = n Then Return outNames(i)
      If star >= 0 AndAlso outNames.LastIndexOf(Nothing) = star AndAlso outNames.Count - 1 <= n Then
        If i < star Then Return outNames(i)
        If n - i <= outNames.Count - star - 1 Then Return outNames(outNames.Count - (n - i))
      End If
    End If
    Dim s As String = Nothing
    SyncLock AllNames
      If Names.TryGetValue(pgName, s) Then Return s
    End SyncLock
    Return If(pgName = "?column?", "", pgName)
  End Function

  Sub SaveNames(sp As Dictionary(Of String, String))
    If sp.Count = 0 OrElse Not Convert.ToBoolean(Scalar("select to_regclass('public.tds_names') is not null")) Then Return
    For Each kv In sp
      Using c As New NpgsqlCommand("insert into public.tds_names(name, spelling) values (@n, @s) on conflict (name) do update set spelling = excluded.spelling", Pg)
        c.Parameters.AddWithValue("n", kv.Key) : c.Parameters.AddWithValue("s", kv.Value)
        c.ExecuteNonQuery()
      End Using
      SyncLock AllNames
        Names(kv.Key) = kv.Value
      End SyncLock
    Next
  End Sub

  ' Column names and types of a query, through a temporary view.
  Function Describe(sql As String) As List(Of String())
    Dim r As New List(Of String())
    WithCmd("CREATE TEMP VIEW tds_probe AS " & sql, Function(c) c.ExecuteNonQuery())
    Try
      Using c As New NpgsqlCommand("select attname::text, format_type(atttypid, atttypmod) from pg_attribute where attrelid = 'pg_temp.tds_probe'::regclass and attnum > 0 order by attnum", Pg), rd = c.ExecuteReader()
        While rd.Read() : r.Add({rd.GetString(0), rd.GetString(1)}) : End While
      End Using
    Finally
      ExecPg("DROP VIEW IF EXISTS pg_temp.tds_probe")
    End Try
    Return r
  End Function

  ' -- transactions
  Sub BeginTran()
    If TranCount = 0 Then
      ExecPg("BEGIN") : TranId = Interlocked.Increment(NextTran) : Saves.Clear()
      Out.EnvBin(8, BitConverter.GetBytes(TranId), {})
    End If
    TranCount += 1
  End Sub

  Sub CommitTran(all As Boolean)
    If TranCount = 0 Then Throw New TdsError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
    TranCount = If(all, 0, TranCount - 1)
    If TranCount = 0 Then ExecPg("COMMIT") : Out.EnvBin(9, {}, BitConverter.GetBytes(TranId))
  End Sub

  Sub RollbackTran(name As String)
    If TranCount = 0 Then Throw New TdsError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
    ' A name that is not a savepoint made here rolls back the whole transaction, while SQL Server
    ' raises an error unless the name is that of the outer transaction.
    If name <> "" AndAlso Saves.Contains(name) Then ExecPg("ROLLBACK TO SAVEPOINT " & TSql.QuoteId(name)) : Return
    ExecPg("ROLLBACK") : TranCount = 0
    Out.EnvBin(10, {}, BitConverter.GetBytes(TranId))
  End Sub

  Sub SaveTran(name As String)
    If TranCount = 0 Then Throw New TdsError(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
    ExecPg("SAVEPOINT " & TSql.QuoteId(name)) : Saves.Add(name)
  End Sub
End Class
